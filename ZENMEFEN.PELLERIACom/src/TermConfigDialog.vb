' Edits one time-clock terminal's settings: LoadTimer_Tick connects, reads the device
' configuration into the controls and checks that the stored terminal code matches, and
' OKBtn_Click writes back to the device only the settings whose control Tag was marked "C" by
' Fields_Changed or ProtocolRadioButton_CheckedChanged. The Loading flag stays True until the read
' finishes, so values filled in by code are never marked as user changes. The export filename and
' record format are always copied into Term.Info and saved. The record format gets a live preview
' built by ParamField, with sample values from ExParam_ParamValueRequest, and parameter names can
' be double-clicked or dragged from ParamsListView into the format box.
Imports ZENMEFEN.Data
Imports ZENMEFEN.ZLib

Public Class TermConfigDialog

    ''' <summary>
    ''' OKBtn_Click can replace this reference with a new TCP or UDP object when the protocol
    ''' changes, so Save in OKBtn_Click and Disconnect in FormClosed act on the replacement.
    ''' </summary>
    Dim Term As ZTerm
    Dim TermFeat As ModelFeaturesInfo 'Features del tipo terminale
    ''' <summary>
    ''' While True, Fields_Changed, ProtocolRadioButton_CheckedChanged and
    ''' RecordFormatTemplatesComboBox_SelectedIndexChanged ignore events. It is cleared only in the
    ''' Finally of LoadTimer_Tick, even when that method exits early.
    ''' </summary>
    Dim Loading As Boolean = True 'TRUE = Caricamento dati
    ''' <summary>
    ''' Set only by LoadTimer_Tick. While False, OKBtn_Click skips the duplicate-code check and
    ''' every write to the device.
    ''' </summary>
    Dim TermOnline As Boolean 'TRUE se raggiungibile via rete
    ''' <summary>
    ''' Holds the contact type read from the device in LoadTimer_Tick, and picks which
    ''' ContactRelayConfigComboBox index and duration handling are used.
    ''' </summary>
    Dim TipoContatto As AccessContactConfigEnum 'Configurazione contatto relè correntemente impostata

    Public Sub New(Term As ZTerm)
        MyBase.New()

        InitializeComponent()

        ' Assigned after InitializeComponent, so events raised while the designer code runs see
        ' Term as Nothing; RecordFormatTextBox_TextChanged guards for this.
        Me.Term = Term

    End Sub
    Private Sub OKBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBtn.Click

        Dim ExTerm As ZTerm
        ' Looks for another device that already uses the typed code; the dialog's own terminal is
        ' passed so it is not counted as a duplicate.
        ExTerm = Terms.Devices.GetByCode(TermCodeTextBox.Text.Trim, Me.Term)
        Dim Ris As ConnectResult
        Dim RestartRequest As Boolean = False 'TRUE = Il terminale deve essere riavviato

        ' Duplicates are rejected only when the terminal is online, because the code is written to
        ' the device only in that case.
        If TermOnline AndAlso ExTerm IsNot Nothing Then
            MessageBox.Show($"Il codice scelto ""{TermCodeTextBox.Text.Trim}"" è già stato assegnato al terminale {ExTerm.StandardName}. Scegliere un codice univoco.", "Codice duplicato", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            TermCodeTextBox.SelectAll()
            TermCodeTextBox.Focus()
            Exit Sub
        End If
        WaitLabel.Visible = True
        WaitLabel.Refresh()
        Try
            Dim TermInfo As DBTermInfo = Term.Info

            'Imposto il nome del file export prima di riscrivere le impostazioni dal terminale, altrimenti si perdono le impostazioni fatte finora!
            TermInfo.ExportFilenameFormat = If(TimbExportCheckBox.Checked, ExportFilenameTextBox.Text, Nothing)
            ' These export fields have no change tracking and are copied into Info on every OK,
            ' online or not. The Finally block persists them through Term.Save.
            TermInfo.ExportRecordFormat = RecordFormatTextBox.Text

            'Imposto il codice del terminale, prima di scrivere su backend
            TermInfo.Code = TermCodeTextBox.Text.Trim

            If TermOnline Then

                ' ProtocolLabel.Tag is set only when the user toggled a protocol radio button
                ' after loading. Even then, the switch happens only when the chosen protocol
                ' differs from the "TCP:" or "UDP:" prefix of the current URI.
                If ProtocolLabel.Tag IsNot Nothing AndAlso
                    ((TCPRadioButton.Checked AndAlso
                     Not Term.URI.StartsWith("TCP:")) OrElse
                    (UDPRadioButton.Checked AndAlso
                     Not Term.URI.StartsWith("UDP:"))) Then

                    ' The current Info is captured here so it can be attached as Tag to the
                    ' replacement object.
                    Dim OldInfo As DBTermInfo = Term.Info

                    'Devo cambiare il protocollo
                    Dim EP As Net.IPEndPoint
                    ' Exact type comparison: only ZTermUDP and ZTermTCP themselves expose the
                    ' endpoint that is reused, and any other runtime type aborts the save through
                    ' the Catch.
                    If Term.GetType Is GetType(ZTermUDP) Then
                        EP = DirectCast(Term, ZTermUDP).EndPoint
                    ElseIf Term.GetType Is GetType(ZTermTCP) Then
                        EP = DirectCast(Term, ZTermTCP).EndPoint
                    Else
                        Throw New ApplicationException($"Tipo terminale {Term.GetType.Name} non previsto!")
                    End If

                    AddLog(EventType.Info, Term, $"Modifica protocollo comunicazione terminale ---> {If(TCPRadioButton.Checked, "TCP", "UDP")}...")

                    ' The old object is unhooked and removed from Terms.Devices before the new one
                    ' is registered. This leaves exactly one entry for the device, with the
                    ' PinRequest handler attached only to the live object.
                    RemoveHandler Term.PinRequest, AddressOf Terms.Term_PinRequest
                    Term.Tag = Nothing
                    Terms.Devices.Remove(Term)
                    If TCPRadioButton.Checked Then
                        Term = New ZTermTCP(EP, Term)
                    Else
                        Term = New ZTermUDP(EP, Term)
                    End If
                    Term.Tag = OldInfo
                    AddHandler Term.PinRequest, AddressOf Terms.Term_PinRequest
                    Terms.Devices.Add(Term)

                    AddLog(EventType.Info, Term, "...completato.")
                    ' The new URI is persisted so the device is recreated with the chosen
                    ' protocol. Term now refers to the new object, so Term.URI and Term.Info.ID
                    ' come from it.
                    DM.Execute("UPDATE Devices SET URI = @URI WHERE ID = @ID", DM.CreateParameter("@URI", DbType.String, Term.URI), DM.CreateParameter("@ID", DbType.Int64, Term.Info.ID))
                End If

                ' Every write below needs a live connection; a failed connect throws so the Catch
                ' reports it and the dialog stays open.
                If Not Term.Connected Then
                    Ris = Term.Connect(0)
                    If Ris <> ConnectResult.Connected Then
                        Throw New ZTermConnectException(Term, Ris)
                    End If
                End If

                ' An empty PIN box is written as 0, which LoadTimer_Tick shows back as an empty
                ' box. The KeyPress handler limits typed input to digits.
                If PinTextBox.Tag IsNot Nothing Then
                    'Rilevato cambiamento nel pin
                    Dim Pin As Integer
                    If PinTextBox.Text.Trim = "" Then
                        Pin = 0
                    Else
                        Pin = CInt(PinTextBox.Text.Trim)
                    End If
                    Term.WriteConfig(ConfigKeyEnum.PinHiLow, Pin)
                    Term.Pin = Pin
                End If

                If FingerprintEnableCheckBox.Tag IsNot Nothing Then
                    ' The device option means "disable fingerprint reading", so the inverse of the
                    ' checkbox is written, matching how LoadTimer_Tick reads it.
                    Term.WriteOption(ConfigKeyEnum.DisabilitaLetturaImpronte, Not FingerprintEnableCheckBox.Checked)
                End If

                If RFIDEnableCheckBox.Tag IsNot Nothing Then
                    Term.WriteOption(ConfigKeyEnum.AbilitaLetturaRFID, RFIDEnableCheckBox.Checked)
                End If

                If FingerPlusRFIDCheckBox.Tag IsNot Nothing Then
                    ' Stored inverted like the fingerprint option: the checkbox is checked when
                    ' the device option is False.
                    Term.WriteOption(ConfigKeyEnum.UsaLetturaMistaImprontaRFID, Not FingerPlusRFIDCheckBox.Checked)
                End If

                If FPSensitivityComboBox.Tag IsNot Nothing Then
                    ' Each combo writes the integer ID of its selected IDText, or 0 when nothing
                    ' is selected. For example, volume "Alto" writes 99.
                    Term.WriteConfig(ConfigKeyEnum.SensibilitaLetturaImpronte, IDText(Of Integer).GetSelectedID(FPSensitivityComboBox, 0))
                End If

                If FingerprintsShowComboBox.Tag IsNot Nothing Then
                    Term.WriteConfig(ConfigKeyEnum.InfoLetturaImpronte, IDText(Of Integer).GetSelectedID(FingerprintsShowComboBox, 0))
                End If

                If PowerKeyLockCheckBox.Tag IsNot Nothing Then
                    Term.WriteOption(ConfigKeyEnum.BloccaStaccaSpina, PowerKeyLockCheckBox.Checked)
                End If

                If VolumeComboBox.Tag IsNot Nothing Then
                    Term.WriteConfig(ConfigKeyEnum.VolumeDiffusioneAudio, IDText(Of Integer).GetSelectedID(VolumeComboBox, 0))
                End If

                If VoiceFeedCheckBox.Tag IsNot Nothing Then
                    Term.WriteOption(ConfigKeyEnum.BIT_ConfigAbilitaFeedbackVocale, VoiceFeedCheckBox.Checked)
                End If

                If KeyBeepCheckBox.Tag IsNot Nothing Then
                    Term.WriteOption(ConfigKeyEnum.AbilitaBeepTastiera, KeyBeepCheckBox.Checked)
                End If

                If TimbFilterNumericUpDown.Tag IsNot Nothing Then
                    Term.WriteConfig(ConfigKeyEnum.FiltroMinutiDoppiaTimbrata, TimbFilterNumericUpDown.Value)
                End If

                'ContactRelayConfigComboBox - ATTENZIONE - DEVE PRECEDERE BellDurationTrackBar
                If ContactRelayConfigComboBox.Tag IsNot Nothing Then
                    ' SelectedIndex 0 maps to RelayLike and 1 to Bell; any other index leaves the
                    ' device contact type untouched.
                    Select Case ContactRelayConfigComboBox.SelectedIndex
                        Case 0
                            Term.AccessContactConfig = AccessContactConfigEnum.RelayLike
                        Case 1
                            Term.AccessContactConfig = AccessContactConfigEnum.Bell
                    End Select
                End If

                ' The duration is in tenths of a second for RelayLike and in whole seconds for
                ' Bell (see BellDurationTrackBar_Scroll), which is why the contact type is written
                ' before it. For example, 25 means 2.5 s for the lock contact but 25 s for the
                ' bell.
                If BellDurationTrackBar.Tag IsNot Nothing Then
                    Term.WriteConfig(ConfigKeyEnum.DurataBuzzerPressioneTasto, BellDurationTrackBar.Value)
                End If

                If DisplayStandbyTimeTrackBar.Tag IsNot Nothing Then
                    Term.WriteConfig(ConfigKeyEnum.SecondiAzzeramentoLCD, DisplayStandbyTimeTrackBar.Value)
                End If

                If FunctionKeyMandatoryCheckBox.Tag IsNot Nothing Then
                    Term.WriteOption(ConfigKeyEnum.ForzaInserimentoCodiceTimbrata, FunctionKeyMandatoryCheckBox.Checked)
                End If

                If WorkcodeMandatoryCheckBox.Tag IsNot Nothing Then
                    Term.WriteOption(ConfigKeyEnum.RichiediCodiceLavoroSempre, WorkcodeMandatoryCheckBox.Checked)
                End If

                If TermNameTextBox.Tag IsNot Nothing Then
                    Term.Name = TermNameTextBox.Text
                End If

                If TermCodeTextBox.Tag IsNot Nothing Then
                    ' The code was already stored in TermInfo.Code above; here it is also written
                    ' to the device, but only when the user edited the code box.
                    Term.DeviceID(False) = TermCodeTextBox.Text.Trim
                End If

                'Scarto timbrature
                TermInfo.DiscardTimbs = DiscardTimbsCheckBox.Checked

                'Lettura configurazione aggiornata
                Term.ReloadConfig()

                'Controllo se il terminale ha bisogno di riavviarsi
                If RestartRequest AndAlso MessageBox.Show("Uno dei parametri che hai modificato richiede il riavvio del terminale. Procedere?", "Riavviare il terminale?", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.OK Then

                    ' RestartRequest is initialised False and nothing in this method sets it, so
                    ' this restart prompt is not reached as written.
                    Term.RestartDevice()
                End If
            End If

            ' Reached only when no exception occurred. Setting DialogResult on a modal form closes
            ' it, while an error leaves the dialog open for another attempt.
            Me.DialogResult = DialogResult.OK

        Catch ex As Exception

            ElabEx(ex, "Errore salvataggio configurazione terminale")

        Finally
            WaitLabel.Visible = False
            ' Runs on success, failure and offline saves alike, so Info changes such as the export
            ' format and code are persisted even if writing to the device failed.
            Term.Save()
            DM.CloseConnection()
        End Try

    End Sub

    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Releases the connection opened by LoadTimer_Tick or OKBtn_Click however the dialog is
    ''' closed.
    ''' </summary>
    Private Sub TermConfigDialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Term IsNot Nothing Then
            If Term.Connected Then
                Term.Disconnect(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the template combo from ExportFileFormats.txt in AppPath, with one "left|right" entry
    ''' per line. Lines starting with "//" are skipped, and so are lines whose '|' is missing, first
    ''' or last. For example, "{A};{B}|Two fields" splits at index 7. By the IDText constructor
    ''' order, the part after '|' becomes the item ID, which Load matches and selection copies into
    ''' RecordFormatTextBox, and the part before it becomes the display text.
    ''' </summary>
    Private Sub LoadRecordFormatTemplates()
        'Apre il file e lo legge per caricare il combo dei formati record preimpostati!
        Dim AppFile As IO.StreamReader = Nothing

        RecordFormatTemplatesComboBox.Items.Clear()
        Try

            AppFile = New IO.StreamReader(IO.Path.Combine(AppPath, "ExportFileFormats.txt"))

            Do While Not AppFile.EndOfStream
                Dim Riga As String = AppFile.ReadLine
                If Not Riga.StartsWith("//") Then
                    Dim idx As Integer = Riga.IndexOf("|")
                    If idx > 0 AndAlso idx < Riga.Length - 1 Then
                        Dim Format As String = StringDeApix(Riga.Substring(0, idx).Trim)
                        Dim Text As String = StringDeApix(Riga.Substring(idx + 1).Trim)
                        RecordFormatTemplatesComboBox.Items.Add(New IDText(Of String)(Text, Format))
                    End If
                End If
            Loop

        Catch ex As Exception
            ElabEx(ex, "Errore caricamento ExportFileFormats.txt")
        Finally
            If AppFile IsNot Nothing Then
                AppFile.Dispose()
                AppFile = Nothing
            End If
            ' Added in Finally, so the "Personalizzato" entry with an empty ID exists even when
            ' the file is missing or unreadable. Load falls back to it, and selecting it enables
            ' manual editing.
            RecordFormatTemplatesComboBox.Items.Add(New IDText(Of String)("", "Personalizzato"))
        End Try

    End Sub
    Private Sub TermConfigDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Register sui bottoni per abilitare la cattura del mouse e del tastiera per la pressione dei tasti!
        RegisterControl(OKBtn, My.Resources.Spunta64)
        RegisterControl(CancelBtn, My.Resources.Cancel64)
        RegisterControl(WaitLabel, My.Resources.Clock64)
        CenterParent(WaitLabel)
        RegisterControl(ExportFilenameBrowseButton, My.Resources.OpenFolder32)

        SetFormInScreen(Me)
        RegisterForm(Me)

        ' Term must already be set by the constructor; the form's Load event needs it for the
        ' title and the export fields.
        Me.Text = String.Format("Configurazione di {0}", Term.StandardName)

        'Popolamento Combo box
        With VolumeComboBox.Items
            ' Item IDs are the raw device values that LoadTimer_Tick matches and OKBtn_Click
            ' writes. FingerprintsShowComboBox puts 3 ("Nessuna") first even though its value is
            ' the highest.
            .Add(New IDText(Of Integer)(50, "Basso"))
            .Add(New IDText(Of Integer)(80, "Medio"))
            .Add(New IDText(Of Integer)(99, "Alto"))
        End With

        With FPSensitivityComboBox.Items
            .Add(New IDText(Of Integer)(0, "Bassa"))
            .Add(New IDText(Of Integer)(1, "Media"))
            .Add(New IDText(Of Integer)(2, "Alta"))
        End With

        With FingerprintsShowComboBox.Items
            .Add(New IDText(Of Integer)(3, "Nessuna"))
            .Add(New IDText(Of Integer)(0, "Mostra impronta"))
            .Add(New IDText(Of Integer)(1, "Mostra corrispondenza"))
            .Add(New IDText(Of Integer)(2, "Mostra entrambe"))
        End With

        LoadRecordFormatTemplates()

        'Inizializzo i campi relativi all'esportazione delle timbrature
        With Term
            TimbExportCheckBox.Checked = .Info.ExportFilenameFormat IsNot Nothing
            ExportFilenameTextBox.Text = If(.Info.ExportFilenameFormat, "")
            RecordFormatTextBox.Text = If(.Info.ExportRecordFormat, "")
        End With
        'Va selezionato dopo aver configurato il TextBox
        For Each ID As IDText(Of String) In RecordFormatTemplatesComboBox.Items
            If String.Compare(ID.ID, RecordFormatTextBox.Text, True) = 0 Then
                RecordFormatTemplatesComboBox.SelectedItem = ID
                Exit For
            End If
        Next

        If RecordFormatTemplatesComboBox.SelectedItem Is Nothing Then
            ' No template matched, so the custom entry with empty ID is chosen, which leaves the
            ' stored format editable as is.
            RecordFormatTemplatesComboBox.SelectedIndex = IDText(Of String).FindIndexByID(RecordFormatTemplatesComboBox, "", -1)
        End If

        ' The slow connect and device reads run in the timer tick, after Load has returned, rather
        ' than inside Load itself.
        LoadTimer.Enabled = True

    End Sub

    Private Sub LoadTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadTimer.Tick
        ' Disabled first so this one-shot load runs only once.
        LoadTimer.Enabled = False
        Try

            ' Push terminals are not configured from here: the tab is disabled and TermOnline
            ' stays False, so OK only saves Info. The Finally block still clears Loading.
            If Term.Info.IsPush Then
                'Terminale remoto non riconfigurabile
                TermOfflineLabel.Visible = True
                TermOfflineLabel.Enabled = True
                TermOfflineLabel.Text = "TERMINALE REMOTO. NON IMPOSTABILE."
                For Each cnt As Control In TermTabPage.Controls
                    cnt.Enabled = False
                Next
                TermOnline = False
                Exit Sub
            End If
            WaitLabel.Visible = True
            WaitLabel.Refresh()
            If Term.Connect(0) = ConnectResult.Connected Then
                TermOnline = True
            Else
                TermOnline = False
                For Each cnt As Control In TermTabPage.Controls
                    cnt.Enabled = False
                Next
                TermOfflineLabel.Visible = True
                TermOfflineLabel.Enabled = True
                Exit Sub
            End If

            TermFeat = Term.GetFeatures

            'Verifico il protocollo
            If Term.URI.StartsWith("UDP:") Then
                UDPRadioButton.Checked = True
            Else
                TCPRadioButton.Checked = True
            End If

            'Scarico e elaboro il nome del terminale
            TermNameTextBox.Text = Term.Name

            'Scarico e elaboro il codice del terminale
            TermCodeTextBox.Text = Term.DeviceID(False)
            ' A Nothing program code is compared as empty text. The text box currently holds the
            ' code read from the device.
            If If(Term.Info.Code, "") <> TermCodeTextBox.Text Then

                Select Case MessageBox.Show($"Il codice memorizzato nel programma ""{Term.Info.Code}"" non corrisponde con quello memorizzato nel terminale ""{TermCodeTextBox.Text}"". Premere SI per usare il codice memorizzato nel programma ""{Term.Info.Code}"" ed impostarlo nel terminale o NO per usare il codice memorizzato nel terminale ""{TermCodeTextBox.Text}"" ed impostarlo nel programma.", "Codici non corrispondenti. Uso quello memorizzato nel programma?", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Case Windows.Forms.DialogResult.Yes
                        'Il codice senza punto è quello del programma. Il valore attualmente presente nel TextBox è quello letto dal terminale.
                        Term.DeviceID(False) = Term.Info.Code

                        TermCodeTextBox.Text = Term.Info.Code

                    ' No adopts the device code into Info. Cancel leaves the two codes different,
                    ' with the device value shown in the box.
                    Case Windows.Forms.DialogResult.No
                        Term.Info.Code = Term.DeviceID(False)
                        TermCodeTextBox.Text = Term.DeviceID(False)

                    Case Windows.Forms.DialogResult.Cancel
                        'Non faccio nulla
                End Select
            End If
            Term.VerifyDeviceID()

            'Scarico e elaboro il pin di comunicazione
            If Term.Pin > 0 Then
                PinTextBox.Text = Term.Pin
            Else
                PinTextBox.Text = ""
            End If

            Dim HasFingerPrintSensor As Boolean = Term.FingerprintSensorAvailable 'Verifico se possibile leggere le impronte digitali
            ' Without a sensor, the fingerprint controls are shown unchecked and disabled,
            ' whatever the device option says.
            FingerprintEnableCheckBox.Checked = HasFingerPrintSensor AndAlso Not Term.ReadOption(ConfigKeyEnum.DisabilitaLetturaImpronte)
            FingerprintEnableCheckBox.Enabled = HasFingerPrintSensor

            RFIDEnableCheckBox.Checked = Term.ReadOption(ConfigKeyEnum.AbilitaLetturaRFID)
            FingerPlusRFIDCheckBox.Checked = Not Term.ReadOption(ConfigKeyEnum.UsaLetturaMistaImprontaRFID)
            FingerPlusRFIDCheckBox.Enabled = HasFingerPrintSensor

            Dim Val As Integer = 0
            ' TryParse leaves Val at 0 on failure. A value that is not one of the combo IDs
            ' selects index -1, the fallback passed to FindIndexByID.
            Integer.TryParse(Term.ReadConfig(ConfigKeyEnum.SensibilitaLetturaImpronte), Val)
            FPSensitivityComboBox.SelectedIndex = IDText(Of Integer).FindIndexByID(FPSensitivityComboBox, Val, -1)
            FPSensitivityComboBox.Enabled = HasFingerPrintSensor

            Val = 3
            ' If the value cannot be parsed, 3 ("Nessuna") is used.
            If Not Integer.TryParse(Term.ReadConfig(ConfigKeyEnum.InfoLetturaImpronte), Val) Then Val = 3
            FingerprintsShowComboBox.SelectedIndex = IDText(Of Integer).FindIndexByID(FingerprintsShowComboBox, Val, -1)
            FingerprintsShowComboBox.Enabled = HasFingerPrintSensor

            PowerKeyLockCheckBox.Checked = Term.ReadOption(ConfigKeyEnum.BloccaStaccaSpina)

            Val = 0
            Integer.TryParse(Term.ReadConfig(ConfigKeyEnum.VolumeDiffusioneAudio), Val)
            VolumeComboBox.SelectedIndex = IDText(Of Integer).FindIndexByID(VolumeComboBox, Val, -1)

            VoiceFeedCheckBox.Checked = Term.ReadOption(ConfigKeyEnum.BIT_ConfigAbilitaFeedbackVocale)
            KeyBeepCheckBox.Checked = Term.ReadOption(ConfigKeyEnum.AbilitaBeepTastiera)

            Val = 0
            Integer.TryParse(Term.ReadConfig(ConfigKeyEnum.FiltroMinutiDoppiaTimbrata), Val)
            TimbFilterNumericUpDown.Value = Val

            'Init campo FunctionKeyMandatoryCheckBox
            FunctionKeyMandatoryCheckBox.Checked = Term.ReadOption(ConfigKeyEnum.ForzaInserimentoCodiceTimbrata)
            WorkcodeMandatoryCheckBox.Checked = Term.ReadOption(ConfigKeyEnum.RichiediCodiceLavoroSempre)

            'Verifico se la relè è prevista
            If TermFeat.ContactRelay Then
                ' The current type is remembered first, so that if the check fails it can be
                ' written back below to reapply the same configuration.
                TipoContatto = Term.AccessContactConfig
                'Se c'è un errore di configurazione offro il controllo
                If Not Term.CheckAccessContactConfig Then
                    If MessageBox.Show($"E' stato rilevato che la configurazione dell'output per {If(Term.AccessContactConfig = AccessContactConfigEnum.RelayLike, "l'elettroserratura", "la campana/sirena")} del terminale non è corretta. Correggere ora? (è un'operazione automatica e sicura, scelta consigliata!)", "Configurazione I/O non corretta", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.OK Then
                        Term.AccessContactConfig = TipoContatto
                        'Eventualmente aggiorno la durata campana/sirena
                        If Term.AccessContactConfig = AccessContactConfigEnum.Bell Then
                            ' TryParse overwrites the preset minimum with 0 on failure, and 0 is
                            ' below the minimum, so an unreadable duration is also raised to
                            ' MinimumBellDurationSec.
                            Val = Term.MinimumBellDurationSec
                            Integer.TryParse(Term.ReadConfig(ConfigKeyEnum.DurataBuzzerPressioneTasto), Val)
                            If Val < Term.MinimumBellDurationSec Then
                                Term.WriteConfig(ConfigKeyEnum.DurataBuzzerPressioneTasto, Term.MinimumBellDurationSec)
                            End If
                        End If
                    End If
                End If

                'Eseguo imposizioni in base ala relè correttamente configurata
                Select Case TipoContatto
                    Case AccessContactConfigEnum.RelayLike
                        ' Setting SelectedIndex first triggers
                        ' ContactRelayConfigComboBox_SelectedIndexChanged, which sets the trackbar
                        ' range (1 to 100 here) before the value is clamped into it. For example,
                        ' a read value of 150 shows as 100.
                        ContactRelayConfigComboBox.SelectedIndex = 0
                        If Not Integer.TryParse(Term.ReadConfig(ConfigKeyEnum.DurataBuzzerPressioneTasto), Val) Then
                            Val = Term.MinimumBellDurationSec
                        End If
                        'Impostazione valore corrente
                        If Val >= BellDurationTrackBar.Minimum AndAlso Val <= BellDurationTrackBar.Maximum Then
                            BellDurationTrackBar.Value = Val
                        Else
                            If Val < BellDurationTrackBar.Minimum Then
                                BellDurationTrackBar.Value = BellDurationTrackBar.Minimum
                            Else
                                BellDurationTrackBar.Value = BellDurationTrackBar.Maximum
                            End If
                        End If

                    Case AccessContactConfigEnum.Bell
                        ' For Bell the range becomes MinimumBellDurationSec to 30, so a device
                        ' value of 45 is shown as 30.
                        ContactRelayConfigComboBox.SelectedIndex = 1
                        If Not Integer.TryParse(Term.ReadConfig(ConfigKeyEnum.DurataBuzzerPressioneTasto), Val) Then
                            Val = Term.MinimumBellDurationSec
                        End If
                        'Impostazione valore corrente
                        If Val >= BellDurationTrackBar.Minimum AndAlso Val <= BellDurationTrackBar.Maximum Then
                            BellDurationTrackBar.Value = Val
                        Else
                            If Val < BellDurationTrackBar.Minimum Then
                                BellDurationTrackBar.Value = BellDurationTrackBar.Minimum
                            Else
                                BellDurationTrackBar.Value = BellDurationTrackBar.Maximum
                            End If
                        End If

                    ' Neither known type: the combo keeps no selection and the duration cannot be
                    ' edited.
                    Case Else
                        'Se c'è un'errore di configurazione disabilito il controllo relè
                        BellDurationTrackBar.Enabled = False
                End Select

            Else
                'Il terminale non ha un relè nè una sirena
                ContactRelayConfigComboBox.Enabled = False
                ' With both controls disabled their Tags are never marked, so OKBtn_Click writes
                ' neither the contact type nor the duration.
                BellDurationTrackBar.Enabled = False
                BellDurationLabel.Text = "Il terminale non ha un relè"
                BellDurationLabel.Tag = "{0:N0}"
            End If

            ' An unparsable value gives 0, which DisplayStandbyTimeTrackBar_Scroll shows as "mai".
            Integer.TryParse(Term.ReadConfig(ConfigKeyEnum.SecondiAzzeramentoLCD), Val)
            DisplayStandbyTimeTrackBar.Value = Val

            DiscardTimbsCheckBox.Checked = Term.Info.DiscardTimbs

        Catch ex As Exception
            ElabEx(ex, "Errore lettura parametri da terminale")
        Finally
            WaitLabel.Visible = False
            ' Cleared in Finally, so change tracking turns on even after an offline, push or
            ' failed load.
            Loading = False
        End Try

    End Sub

    Private Sub PinTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles PinTextBox.KeyDown
    End Sub

    Private Sub PinTextBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles PinTextBox.KeyPress
        'Autorizzo soltano i numeri
        If e.KeyChar < "0" OrElse e.KeyChar > "9" Then
            If e.KeyChar <> ChrW(Keys.Back) Then 'Escludo backspace
                e.Handled = True
                Beep()
            End If
        End If
    End Sub

    Private Sub Fields_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PinTextBox.TextChanged, _
        FingerprintEnableCheckBox.CheckedChanged, _
        RFIDEnableCheckBox.CheckedChanged, _
        FingerPlusRFIDCheckBox.CheckedChanged, _
        FPSensitivityComboBox.SelectedIndexChanged, _
        FingerprintsShowComboBox.SelectedIndexChanged, _
        PowerKeyLockCheckBox.CheckedChanged, _
        VolumeComboBox.SelectedIndexChanged, _
        VoiceFeedCheckBox.CheckedChanged, _
        BellDurationTrackBar.ValueChanged, _
        KeyBeepCheckBox.CheckedChanged, _
        TimbFilterNumericUpDown.ValueChanged, _
        DisplayStandbyTimeTrackBar.ValueChanged, FunctionKeyMandatoryCheckBox.CheckedChanged, WorkcodeMandatoryCheckBox.CheckedChanged, TermNameTextBox.TextChanged, TermCodeTextBox.TextChanged

        ' Marks only the control that raised the event. OKBtn_Click then writes just those
        ' settings, leaving unchanged device values untouched.
        If Loading Then Exit Sub

        DirectCast(sender, Control).Tag = "C"

    End Sub

    Private Sub ProtocolRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UDPRadioButton.CheckedChanged, TCPRadioButton.CheckedChanged
        If Loading Then Exit Sub

        ' The mark goes on ProtocolLabel rather than the radio buttons, because one flag covers
        ' both and OKBtn_Click checks only that label.
        ProtocolLabel.Tag = "C"

    End Sub

    Private Sub DefaultButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DefaultButton.Click
        ' These assignments raise the change events after loading, so every touched control gets
        ' marked and is written on OK. Controls disabled for missing hardware are skipped.
        If MessageBox.Show("Ripristinare i valori di default?", "Ripristino valori di default", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.OK Then

            'Se c'è il sensore impronte è pre-selezionato l'utilizzo
            If FingerprintEnableCheckBox.Enabled Then FingerprintEnableCheckBox.Checked = True

            'Abilita RFID
            RFIDEnableCheckBox.Checked = True

            'Disattiva RFID + Impronta
            If FingerPlusRFIDCheckBox.Enabled Then FingerPlusRFIDCheckBox.Checked = False

            'Sensibilit impronte
            If FPSensitivityComboBox.Enabled Then FPSensitivityComboBox.SelectedIndex = IDText(Of Integer).FindIndexByID(FPSensitivityComboBox, 1, -1)

            'Mostra impronte
            If FingerprintsShowComboBox.Enabled Then FingerprintsShowComboBox.SelectedIndex = IDText(Of Integer).FindIndexByID(FingerprintsShowComboBox, 2, -1)

            'Blocca spina
            PowerKeyLockCheckBox.Checked = False

            'Volume
            VolumeComboBox.SelectedIndex = IDText(Of Integer).FindIndexByID(VolumeComboBox, 99, -1)

            'Voice Feed
            If VoiceFeedCheckBox.Enabled Then VoiceFeedCheckBox.Checked = True

            'Beep
            KeyBeepCheckBox.Checked = True

            'Filtro doppie timbrature
            TimbFilterNumericUpDown.Value = 1

            'Durata sirena / contatto
            BellDurationTrackBar.Value = If(BellDurationTrackBar.Minimum > 5, BellDurationTrackBar.Minimum, 5)

            'Spegnimento display
            DisplayStandbyTimeTrackBar.Value = 30

            'Configurazione elettroserratura - SEMPRE PER ULTIMO
            If ContactRelayConfigComboBox.Enabled Then ContactRelayConfigComboBox.SelectedIndex = 1

        End If
    End Sub

    Private Sub BellDurationTrackBar_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles BellDurationTrackBar.Scroll, BellDurationTrackBar.ValueChanged
        ' The label Tag holds the format string set by
        ' ContactRelayConfigComboBox_SelectedIndexChanged or LoadTimer_Tick; until one is set, the
        ' label is left as is.
        If BellDurationLabel.Tag IsNot Nothing Then
            Select Case ContactRelayConfigComboBox.SelectedIndex
                Case 0
                    'Elettroserratura - gestita in decimi di secondi
                    BellDurationLabel.Text = String.Format(BellDurationLabel.Tag, BellDurationTrackBar.Value / 10)
                Case 1
                    'Sirena - gestita in secondi interi
                    BellDurationLabel.Text = String.Format(BellDurationLabel.Tag, BellDurationTrackBar.Value)
                Case Else
                    BellDurationLabel.Text = "Tipo contatto non valido"
            End Select
        End If
    End Sub

    Private WithEvents ExParam As ParamField

    Private Sub RecordFormatTextBox_TextChanged(sender As Object, e As EventArgs) Handles RecordFormatTextBox.TextChanged
        ' TextChanged can fire during InitializeComponent, before the constructor assigns Term;
        ' the preview needs Term for its sample values.
        If Term Is Nothing Then Exit Sub
        ExParam = New ParamField(RecordFormatTextBox.Text)
        Try
            ' ExParam_ParamValueRequest supplies the sample values. A format that cannot be
            ' rendered shows its exception message in the example box instead of failing.
            RecordExampleTextBox.Text = ExParam.ToString
        Catch ex As Exception
            RecordExampleTextBox.Text = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Supplies sample values for the preview only. TERMID and TERMCODE use the real terminal,
    ''' TERMNAME is blank unless NameRequested is set, and TERMCODEASNUM gives 0 for a non-numeric
    ''' code. Unknown names render as a message text.
    ''' </summary>
    Private Sub ExParam_ParamValueRequest(sender As Object, e As ParamField.ParamValueRequestEventArgs) Handles ExParam.ParamValueRequest
        Select Case e.Name.ToUpper
            Case "TIMBID"
                e.Value = 54321
            Case "TERMID"
                e.Value = Term.Info.ID
            Case "TERMNAME"
                e.Value = If(Term.NameRequested, Term.Name, "")
            Case "TERMCODE"
                e.Value = Term.Info.Code
            Case "TERMCODEASNUM"
                e.Value = If(IsNumeric(Term.Info.Code), CLng(Term.Info.Code), 0L)
            Case "DATETIME"
                e.Value = Now
            Case "USERID"
                e.Value = 999
            Case "USERCODE"
                e.Value = "123"
            Case "USERNUMCODE"
                e.Value = 123
            Case "USERNAME"
                e.Value = "Paolo"
            Case "USERSURNAME"
                e.Value = "Verdi"
            Case "FUNCTION"
                e.Value = 1
            Case "SOURCE"
                e.Value = 4
            Case "WORKCODE"
                e.Value = 0
            Case "WEEKDAY"
                e.Value = CInt(Now.DayOfWeek)
            Case "RECEIVEDATE", "NOW"
                e.Value = Now
            Case "AUTOSENSE"
                e.Value = True
            Case "DIRECTION"
                e.Value = "O"
            Case "REFDATE"
                e.Value = Now.Date.AddDays(1)
            Case Else
                e.Value = "Parametro " & e.Name & " non previsto"
        End Select

    End Sub

    Private Sub TimbExportCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles TimbExportCheckBox.CheckedChanged
        ExportPanel.Enabled = TimbExportCheckBox.Checked
    End Sub

    Private Sub ExportFilenameBrowseButton_Click(sender As Object, e As EventArgs) Handles ExportFilenameBrowseButton.Click
        If ExportSaveFileDialog.ShowDialog = DialogResult.OK Then
            ExportFilenameTextBox.Text = ExportSaveFileDialog.FileName
        End If
    End Sub

    Private Sub ParamsListView_DoubleClick(sender As Object, e As EventArgs) Handles ParamsListView.DoubleClick
        ' Inserts the item text at the caret, replacing nothing, and only while the custom format
        ' box is editable.
        If ParamsListView.SelectedItems.Count <> 1 OrElse Not RecordFormatTextBox.Enabled Then Exit Sub
        RecordFormatTextBox.SelectionLength = 0
        RecordFormatTextBox.SelectedText = ParamsListView.SelectedItems(0).Text
    End Sub

    Dim DragStartPoint As Point = Point.Empty 'Punto iniziale drag dei parametri
    Private Sub ParamsListView_MouseDown(sender As Object, e As MouseEventArgs) Handles ParamsListView.MouseDown
        If ParamsListView.SelectedItems.Count <> 1 Then Exit Sub
        DragStartPoint = New Point(e.X, e.Y)
    End Sub

    Private Sub ParamsListView_MouseMove(sender As Object, e As MouseEventArgs) Handles ParamsListView.MouseMove
        ' The drag starts only after the mouse travels more than 5 pixels in total along x plus y
        ' from the press point. For example, 3 right and 3 down gives 6. The item Tag is sent when
        ' present, otherwise its text.
        If DragStartPoint <> Point.Empty AndAlso Math.Abs(e.X - DragStartPoint.X) + Math.Abs(e.Y - DragStartPoint.Y) > 5 Then
            Dim param As String = ParamsListView.SelectedItems(0).Tag
            If param Is Nothing Then param = ParamsListView.SelectedItems(0).Text
            ParamsListView.DoDragDrop(param, DragDropEffects.Copy)
            ' Reset after the drag so one press starts at most one drag; MouseUp resets it too.
            DragStartPoint = Point.Empty
        End If
    End Sub

    Private Sub ParamsListView_MouseUp(sender As Object, e As MouseEventArgs) Handles ParamsListView.MouseUp
        DragStartPoint = Point.Empty
    End Sub

    Private Sub RecordFormatTextBox_DragEnter(sender As Object, e As DragEventArgs) Handles RecordFormatTextBox.DragEnter
        If Not RecordFormatTextBox.Enabled Then Exit Sub
        e.Effect = DragDropEffects.Copy
    End Sub

    Private Sub RecordFormatTextBox_DragDrop(sender As Object, e As DragEventArgs) Handles RecordFormatTextBox.DragDrop
        If e.Effect = DragDropEffects.Copy Then
            ' The temporary trailing space gives GetCharIndexFromPosition a character past the
            ' last real one, so a drop beyond the end of the text inserts after it. The last
            ' character is removed again once the text is inserted.
            RecordFormatTextBox.Text &= " "
            Dim idx As Integer = RecordFormatTextBox.GetCharIndexFromPosition(RecordFormatTextBox.PointToClient(New Point(e.X, e.Y)))
            RecordFormatTextBox.SelectionStart = idx
            RecordFormatTextBox.SelectedText = e.Data.GetData(GetType(String))
            RecordFormatTextBox.Text = RecordFormatTextBox.Text.Substring(0, RecordFormatTextBox.Text.Length - 1)
        End If
    End Sub

    Private Sub RecordFormatTemplatesComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RecordFormatTemplatesComboBox.SelectedIndexChanged
        Dim curid As IDText(Of String) = RecordFormatTemplatesComboBox.SelectedItem
        ' Only the custom entry (empty ID) allows manual editing; templates lock the box to their
        ' format.
        RecordFormatTextBox.Enabled = curid IsNot Nothing AndAlso curid.ID = ""
        ' During loading the stored format must survive. When the user picks an entry, its ID
        ' replaces the text, so the custom entry clears it.
        If Not Loading Then
            'Solo in caso di actione dell'utente aggiorno il testo
            RecordFormatTextBox.Text = curid.ID
        End If
    End Sub

    Private Sub DisplayStandbyTimeTrackBar_Scroll(sender As Object, e As EventArgs) Handles DisplayStandbyTimeTrackBar.Scroll, DisplayStandbyTimeTrackBar.ValueChanged
        ' The label Tag holds the format string. For example, 5 gives "5 min" and 0 gives "mai".
        DisplayStandbyTimeLabel.Text = String.Format(DisplayStandbyTimeLabel.Tag, If(DisplayStandbyTimeTrackBar.Value > 0, DisplayStandbyTimeTrackBar.Value & " min", "mai"))
    End Sub

    Private Sub DiscardTimbsCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles DiscardTimbsCheckBox.CheckedChanged
        DiscardTimbsWarningLabel.Visible = DiscardTimbsCheckBox.Checked
        With DiscardTimbsCheckBox
            ' Red with white text while checked, back to system colours when unchecked, together
            ' with the warning label.
            .BackColor = If(.Checked, Drawing.Color.Red, SystemColors.Control)
            .ForeColor = If(.Checked, Drawing.Color.White, SystemColors.ControlText)
        End With
    End Sub

    ''' <summary>
    ''' Switching the contact type changes the duration's unit and range: 1 to 100 tenths of a
    ''' second for the lock contact, and MinimumBellDurationSec to 30 whole seconds for the bell.
    ''' The label is then refreshed for the current value.
    ''' </summary>
    Private Sub ContactRelayConfigComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ContactRelayConfigComboBox.SelectedIndexChanged
        Select Case ContactRelayConfigComboBox.SelectedIndex
            Case 0
                'Contatto elettroserratura
                BellDurationLabel.Tag = $"Durata contatto elettroserratura: {{0:N1}} sec"
                Try
                    BellDurationTrackBar.Minimum = 1
                    BellDurationTrackBar.Maximum = 100
                Catch ex As Exception
                    ElabEx(ex, "Errore impostazione scala allarme.")
                End Try

            Case 1
                'Campana / Sirena
                BellDurationLabel.Tag = $"Durata sirena: {{0}} sec"
                Try
                    BellDurationTrackBar.Minimum = Term.MinimumBellDurationSec
                    BellDurationTrackBar.Maximum = 30
                Catch ex As Exception
                    ElabEx(ex, "Errore impostazione scala allarme.")
                End Try

            Case Else
                'Non fa nulla
        End Select
        'Aggiorno durata
        BellDurationTrackBar_Scroll(Me, New EventArgs)

        ' The combo is marked through Fields_Changed because it is not in that handler's event
        ' list. Loading still suppresses the mark.
        Fields_Changed(sender, e)

    End Sub
End Class
