Imports Microsoft.Win32
Imports System.Data.Odbc
Imports System.Text

Namespace WinForms
Public Class ODBCConnector
    Private ODBCINSTRegKey As RegistryKey
    Private ODBCRegKey As RegistryKey
    Private ProviderRegKey As RegistryKey
    Private CurrentItem As DBConnectionInfo

#Region " Proprietà pubbliche "

    ''' <summary>
    ''' ConnectionString letta e restituita
    ''' </summary>
    Protected Overrides Function OnGetConnectionString(ByVal EncryptPassword As Boolean) As String
        Return GetConnectionString(EncryptPassword)
    End Function

    ''' <summary>
    ''' Provider nominale, restituito
    ''' </summary>
    Protected Overrides Function OnGetProviderName() As String
        Return "ODBC"
    End Function

    ''' <summary>
    ''' ConnectionString impostata senza fare nulla!
    ''' </summary>
    Protected Overrides Sub OnSetConnectionString(ByVal ConnectionString As String)
    End Sub

    ''' <summary>
    ''' Carica configurazione presente nella lista dei precedenti
    ''' </summary>
    Protected Overrides Sub OnParamsLoaded()
        ' Only the most recent entry, index 0, is restored. With an empty list the controls keep
        ' their defaults.
        If DBMRU.Count > 0 Then
            'Recupera valori
            CurrentItem = DBMRU(0)
            With CurrentItem

                'Seleziona tab DSN o Manuale (seleziona anche in listbox)
                If .ContainsKey("DSN") Then
                    'Siamo in modalità DSN
                    Tabs.SelectedTab = DSNTabPage
                    ' A change of selection fires DSNListBox_SelectedIndexChanged, which fills
                    ' credentials and custom parameters from the same entry. The lines below then
                    ' set them again.
                    DSNListBox.SelectedIndex = IDText(Of String).FindIndexByID(DSNListBox, .GetValue("DSN", ""), -1)

                    'Scroll?
                    If DSNListBox.SelectedIndex > -1 Then DSNListBox.TopIndex = DSNListBox.SelectedIndex
                Else
                    'Siamo in modalità stringa standard                    
                    Tabs.SelectedTab = ManualTabPage
                    ' Setting the selection fires DriverListBox_SelectedIndexChanged, which opens
                    ' ProviderRegKey and shows the matching panel. ProviderSpecificTextBox reads
                    ' that key, so this must come before the provider-specific text is restored. A
                    ' driver that is no longer installed gives -1 and clears the selection.
                    DriverListBox.SelectedIndex = DriverListBox.Items.IndexOf(.GetValue("Driver", ""))

                    'Scroll?
                    If DriverListBox.SelectedIndex > -1 Then DriverListBox.TopIndex = DriverListBox.SelectedIndex

                    '..parametro specifico
                    If DriverListBox.SelectedIndex > -1 Then ProviderSpecificTextBox.Text = .GetValue("ProviderSpecific", "")
                End If

                'Utente?
                If .ContainsKey("Username") Then
                    'Check ON
                    UsernameAndPasswordCheckBox.Checked = True
                    UsernameTextBox.Text = .GetValue("Username", "")
                    PasswordTextBox.Text = .GetValue("Password", "")
                Else
                    'Check OFF
                    UsernameAndPasswordCheckBox.Checked = False
                End If

                'Altri parametri custom
                CustomParamsTextBox.Text = .GetValue("CustomParams", "")

            End With
        End If
    End Sub

    ''' <summary>
    ''' Salva parametri all'interno dell'elemento della lista dei precedenti
    ''' </summary>
    Protected Overrides Sub OnParamsBeforeSave()
        Dim CurrentInfo As DBConnectionInfo

        'Prepara parametri comuni / in base alla modalità di connessione
        If Tabs.SelectedTab Is DSNTabPage Then
            'Siamo in modalità DSN
            If DSNListBox.SelectedIndex = -1 Then Exit Sub

            'Ottiene elemento e ne controlla l'esistenza nella lista dei ricordati e nel caso
            CurrentInfo = DBMRU.FindItem("DSN", DirectCast(DSNListBox.SelectedItem, IDText(Of String)).ID)
            ' Move to front. An entry already at index 0 stays put, one further down is removed
            ' here and reinserted at 0 below, and a new one is inserted at 0. DSN entries are
            ' matched by "DSN" and manual ones by "Driver", so both kinds coexist in the list.
            If CurrentInfo IsNot Nothing AndAlso DBMRU.IndexOf(CurrentInfo) > 0 Then
                'Rimuove dalla posizione attuale
                DBMRU.Remove(CurrentInfo)
            End If

            'Se necessario lo crea...
            If CurrentInfo Is Nothing Then
                CurrentInfo = New DBConnectionInfo()
            End If

            'L'aggiunge in cima alla lista
            If DBMRU.Contains(CurrentInfo) = False Then
                DBMRU.Insert(0, CurrentInfo)
            End If

            'Elemento comune
            CurrentInfo.SetValue("DSN", DirectCast(DSNListBox.SelectedItem, IDText(Of String)).ID, False)

        ElseIf Tabs.SelectedTab Is ManualTabPage Then
            'Siamo in modalità stringa standard    
            If DriverListBox.SelectedIndex = -1 Then Exit Sub

            'Ottiene elemento e ne controlla l'esistenza nella lista dei ricordati e nel caso
            CurrentInfo = DBMRU.FindItem("Driver", DriverListBox.SelectedItem.ToString)
            ' Same move to front as the DSN branch, keyed by driver name.
            If CurrentInfo IsNot Nothing AndAlso DBMRU.IndexOf(CurrentInfo) > 0 Then
                'Rimuove dalla posizione attuale
                DBMRU.Remove(CurrentInfo)
            End If

            'Se necessario lo crea...
            If CurrentInfo Is Nothing Then
                CurrentInfo = New DBConnectionInfo()
            End If

            'L'aggiunge in cima alla lista
            If DBMRU.Contains(CurrentInfo) = False Then
                DBMRU.Insert(0, CurrentInfo)
            End If

            'Aggiorna elementi
            CurrentInfo.SetValue("Driver", DriverListBox.SelectedItem.ToString, False)
            CurrentInfo.SetValue("ProviderSpecific", ProviderSpecificTextBox.Text, False)

        Else
            Throw New ArgumentOutOfRangeException()
        End If

        'Salva username/password oppure no
        If UsernameAndPasswordCheckBox.Checked = True Then
            CurrentInfo.SetValue("Username", UsernameTextBox.Text, False)
            CurrentInfo.SetValue("Password", PasswordTextBox.Text, True)
        Else
            ' Removing the keys means the next load leaves the checkbox unchecked, since
            ' OnParamsLoaded and the list handlers test ContainsKey("Username").
            If CurrentInfo.ContainsKey("Username") = True Then CurrentInfo.Remove("Username")
            If CurrentInfo.ContainsKey("Password") = True Then CurrentInfo.Remove("Password")
        End If

        'Salva altri parametri aggiuntivi
        CurrentInfo.SetValue("CustomParams", CustomParamsTextBox.Text, False)
    End Sub

#End Region

#Region " Test connessione "
    ''' <summary>
    ''' Prova a connettersi con i parametri correnti
    ''' </summary>
    Protected Overrides Function OnTestConnection() As String
        Dim Connection As OdbcConnection = Nothing

        Try
            'Prova
            Connection = New OdbcConnection(GetConnectionString(False))
            Connection.Open()
            ' An empty string means success. Any failure comes back as a message instead of an
            ' exception, including the missing-selection errors from GetConnectionString.
            Return String.Empty

        Catch ex As Exception
            'Restituisce il messaggio dell'eccezione
            Return DataMaster.ExceptionMessage(ex)

        Finally
            'Chiudiamo la connessione
            If Connection IsNot Nothing AndAlso Connection.State <> System.Data.ConnectionState.Closed Then
                ' Runs whether Open succeeded or not. A connection that never opened is left
                ' alone.
                Connection.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Ottiene stringa di connessione a partire dai dati della gui
    ''' </summary>
    Private Function GetConnectionString(ByVal EncryptPassword As Boolean) As String
        ' Segments are appended in a fixed order: DSN or Driver, then the provider-specific part,
        ' then Uid/Pwd, then custom parameters.
        Dim ConnectionString As New StringBuilder
        Dim ExtraParam As String

        'Prepara parametri comuni / in base alla modalità di connessione
        If Tabs.SelectedTab Is DSNTabPage Then
            'Siamo in modalità DSN
            If DSNListBox.SelectedIndex = -1 Then
                ' Thrown to callers. OnTestConnection turns it into the returned message.
                Throw New ApplicationException("Non è stato selezionato un DSN!")
            Else
                'Legge DSN
                ConnectionString.AppendFormat("DSN={0}; ", DirectCast(DSNListBox.SelectedItem, IDText(Of String)).ID)
            End If

        ElseIf Tabs.SelectedTab Is ManualTabPage Then
            'Siamo in modalità stringa standard
            If DriverListBox.SelectedIndex = -1 Then
                Throw New ApplicationException("Non è stato selezionato un driver!")
            Else
                'Legge driver
                ConnectionString.AppendFormat("Driver={{{0}}}; ", DriverListBox.SelectedItem.ToString)

                'Legge parametro specifico
                If ProviderRegKey.GetValue("FileUsage", "0") = 1 Or ProviderRegKey.GetValue("FileUsage", "0") = 2 Then
                    'Usa DBQ!
                    'Ma se è un FoxPro usa un codice diverso!
                    If DriverListBox.SelectedItem.ToString.Contains("FoxPro") Then
                        ' Drivers whose name contains "FoxPro" get SourceType/SourceDB plus fixed
                        ' options instead of DBQ. The path from the file or folder box goes in as
                        ' typed.
                        ConnectionString.Append("SourceType=DBF; ")
                        ConnectionString.AppendFormat("SourceDB={0}; ", ProviderSpecificTextBox.Text)
                        ConnectionString.Append("Exclusive=No; ")
                        ConnectionString.Append("NULL=NO;Collate=Machine;BACKGROUNDFETCH=NO;DELETED=YES;")
                    Else
                        ConnectionString.AppendFormat("DBQ={0}; ", ProviderSpecificTextBox.Text)
                    End If
                Else
                    'Di default usa ciò che è stato scritto nella apposita casella...
                    ExtraParam = ProviderSpecificTextBox.Text.Trim
                    ' Keeps the next key separated. "Server=x" becomes "Server=x; ", and an empty
                    ' box adds a lone "; ".
                    If ExtraParam.EndsWith(";") = False Then ExtraParam += "; "
                    ConnectionString.Append(ExtraParam)
                End If

            End If
        Else
            Throw New ArgumentOutOfRangeException()
        End If

        'Controlla se deve usare nome utente con password
        If UsernameAndPasswordCheckBox.Checked = True Then
            ' With EncryptPassword true, the Pwd value is the output of Crypt.GetEncryptedString
            ' rather than the password itself. OnTestConnection passes False, so it opens with the
            ' plain text. Unlike the earlier segments, this one ends with ";" and no space.
            ConnectionString.AppendFormat("Uid={0}; Pwd={1};", UsernameTextBox.Text, If(EncryptPassword = True, Crypt.GetEncryptedString(PasswordTextBox.Text, "PWS", True), PasswordTextBox.Text))
        End If

        'Aggiunge eventuali parametri aggiuntivi
        ExtraParam = CustomParamsTextBox.Text.Trim
        If ExtraParam <> "" Then
            ConnectionString.Append(ExtraParam)
            ' "Timeout=5" becomes "Timeout=5;". An empty box adds nothing.
            If ExtraParam.EndsWith(";") = False Then ConnectionString.Append(";")
        End If

        'Restituisce la stringa compilata
        Return ConnectionString.ToString
    End Function
#End Region

#Region " Caricamento "

    ''' <summary>
    ''' Carica contenuto di base per le combobox
    ''' </summary>
    Private Sub ODBCConnector_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim DSNSection As RegistryKey

        Try
            'Carica gli elementi
            ODBCINSTRegKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\ODBC\ODBCINST.INI")
            ' Both lists come from HKEY_LOCAL_MACHINE, so only machine-wide drivers and system
            ' DSNs appear. If a key is missing, OpenSubKey returns Nothing and the loop below
            ' throws into the Catch, leaving the lists as filled so far.
            ODBCRegKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\ODBC\ODBC.INI")

            'Carica driver ODBC
            For Each DriverName As String In ODBCINSTRegKey.OpenSubKey("ODBC Drivers").GetValueNames
                DriverListBox.Items.Add(DriverName)
            Next

            'Carica DSN di sistema
            DSNSection = ODBCRegKey.OpenSubKey("ODBC Data Sources")
            For Each DSNName As String In DSNSection.GetValueNames
                ' The ID is the bare DSN name used in "DSN=". The text also shows the registered
                ' driver, for example "Sales [SQL Server]".
                DSNListBox.Items.Add(New IDText(Of String)(DSNName, String.Format("{0} [{1}]", DSNName, DSNSection.GetValue(DSNName, "NULLO"))))
            Next
            DSNSection.Close()
            ODBCRegKey.Close()

        Catch ex As Exception
            FriendlyException.Show(ex, "Errore caricamento driver ODBC")
        End Try
    End Sub

    ''' <summary>
    ''' Chiude le chiavi di registro ancora aperte
    ''' </summary>
    Private Sub ODBCConnector_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        If ProviderRegKey IsNot Nothing Then ProviderRegKey.Close()
        If ODBCINSTRegKey IsNot Nothing Then ODBCINSTRegKey.Close()
    End Sub
#End Region

#Region " Modifica modalità "

    ''' <summary>
    ''' Modifica configurazione in base ai provider scelti
    ''' </summary>
    Private Sub DriverListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DriverListBox.SelectedIndexChanged
        Try
            'Sospende il layout
            ManualTabPage.SuspendLayout()

            'Nasconde tutto
            FilePanel.Visible = False
            FolderPanel.Visible = False
            RawPanel.Visible = False

            'Esce se non trova niente!
            If DriverListBox.SelectedIndex = -1 Then
                ' Leaving here still runs the Finally, so layout is resumed and all three panels
                ' stay hidden.
                Exit Sub

            Else
                'Apre la chiave del driver scelto
                If ProviderRegKey IsNot Nothing Then ProviderRegKey.Close()
                ProviderRegKey = ODBCINSTRegKey.OpenSubKey(DriverListBox.SelectedItem)
            End If

            'Controlla se serve un file oppure no
            Select Case CStr(ProviderRegKey.GetValue("FileUsage", "0"))
                ' FileUsage "1" means a folder, "2" a file, and anything else a free provider
                ' string. ProviderSpecificTextBox and GetConnectionString map the same values and
                ' must change together.
                Case "1"
                    'Serve una cartella
                    FolderPanel.Visible = True

                Case "2"
                    'Serve un file che ti dico io
                    FilePanel.Visible = True
                    ' The part before the bar is the text shown and the part after it is the
                    ' pattern list, which needs semicolons. FileExtns "*.mdb,*.accdb" gives
                    ' "*.mdb,*.accdb|*.mdb;*.accdb".
                    FileBrowserDialog.Filter = CStr(ProviderRegKey.GetValue("FileExtns", "*.*")) & "|" & CStr(ProviderRegKey.GetValue("FileExtns", "*.*")).Replace(",", ";")
                    FileBrowserDialog.Title = "Apri file di " & DriverListBox.SelectedItem.ToString

                Case Else
                    'Non serve nulla di particolare
                    RawPanel.Visible = True

            End Select

            'La prima volta se ho il database in cache lavoro su quello, altrimenti lo creo con valori standard
            CurrentItem = DBMRU.FindItem("Driver", DriverListBox.SelectedItem.ToString)
            ' Switching drivers reloads the fields from that driver's stored entry or clears them,
            ' so unsaved edits for the previous driver are lost.
            If CurrentItem IsNot Nothing Then
                'Elemento presente nella cache
                ProviderSpecificTextBox.Text = CurrentItem.GetValue("ProviderSpecific", "")

                'Username/passowrd
                UsernameAndPasswordCheckBox.Checked = CurrentItem.ContainsKey("Username")
                ' Setting Checked fires CheckedChanged, which enables or disables the two boxes to
                ' match.
                If UsernameAndPasswordCheckBox.Checked = True Then
                    UsernameTextBox.Text = CurrentItem.GetValue("Username", "")
                    PasswordTextBox.Text = CurrentItem.GetValue("Password", "")
                Else
                    UsernameTextBox.Text = ""
                    PasswordTextBox.Text = ""
                End If

                'Parametri custom
                CustomParamsTextBox.Text = CurrentItem.GetValue("CustomParams", "")
            Else
                'No?! Allora valori standard
                ProviderSpecificTextBox.Text = ""
                UsernameAndPasswordCheckBox.Checked = False
                UsernameTextBox.Text = ""
                PasswordTextBox.Text = ""
                CustomParamsTextBox.Text = ""
            End If

        Catch ex As Exception
            FriendlyException.Show(ex, "Errore selezione driver")
        Finally
            'Torna il layout
            ManualTabPage.ResumeLayout()
        End Try

    End Sub

    ''' <summary>
    ''' Restituisce il textbox dove impostare i parametri aggiuntivi
    ''' (dipende dal tipo di provider scelto al momento)
    ''' </summary>
    ReadOnly Property ProviderSpecificTextBox() As TextBox
        Get
            'Controlla se serve un file oppure no
            Select Case ProviderRegKey.GetValue("FileUsage", "0")
                ' Must stay in step with the FileUsage cases in
                ' DriverListBox_SelectedIndexChanged, or the text is read from a hidden box.
                Case "1"
                    'Serve una cartella
                    Return FolderTextBox
                Case "2"
                    'Serve un file che ti dico io
                    Return FileTextBox
                Case Else
                    'Non serve nulla di particolare
                    Return RawTextBox
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Variante che rende abilitati o disabilitati username e password
    ''' </summary>
    Private Sub UsernameAndPasswordCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UsernameAndPasswordCheckBox.CheckedChanged
        ' Disabled boxes keep their text. GetConnectionString and OnParamsBeforeSave ignore it
        ' while the box is unchecked.
        UsernameTextBox.Enabled = UsernameAndPasswordCheckBox.Checked
        PasswordTextBox.Enabled = UsernameAndPasswordCheckBox.Checked
    End Sub
#End Region

#Region " Sfoglia "

    ''' <summary>
    ''' Esegue la navigazione nei file
    ''' </summary>
    Private Sub FileBrowseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FileBrowseButton.Click
        Try
            'Mostra e aggiorna?
            FileBrowserDialog.FileName = FileTextBox.Text
            ' Seeding FileName opens the dialog on the current path. Cancel leaves the box
            ' unchanged.
            If FileBrowserDialog.ShowDialog = Windows.Forms.DialogResult.OK Then FileTextBox.Text = FileBrowserDialog.FileName

        Catch ex As Exception
            FriendlyException.Show(ex, "Errore sfoglia file")
        End Try
    End Sub

    ''' <summary>
    ''' Esegue la navigazione nelle cartelle
    ''' </summary>
    Private Sub FolderBrowseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FolderBrowseButton.Click
        Try
            'Mostra e aggiorna?
            FolderBrowserDialog.SelectedPath = FolderTextBox.Text
            ' Same for folders: Cancel leaves the box unchanged.
            If FolderBrowserDialog.ShowDialog = Windows.Forms.DialogResult.OK Then FolderTextBox.Text = FolderBrowserDialog.SelectedPath

        Catch ex As Exception
            FriendlyException.Show(ex, "Errore sfoglia cartelle")
        End Try
    End Sub

#End Region

#Region " Selezione elementi "

    ''' <summary>
    ''' Modifica altre caselle a seconda del valore scelto
    ''' </summary>
    Private Sub DSNListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DSNListBox.SelectedIndexChanged
        'La prima volta se ho il database in cache lavoro su quello, altrimenti lo creo con valori standard
        CurrentItem = DBMRU.FindItem("DSN", DirectCast(DSNListBox.SelectedItem, IDText(Of String)).ID)
        ' The DSN tab has no provider-specific box, so only credentials and custom parameters are
        ' restored.
        If CurrentItem IsNot Nothing Then
            'Elemento presente nella cache
            'Username/passowrd
            UsernameAndPasswordCheckBox.Checked = CurrentItem.ContainsKey("Username")
            If UsernameAndPasswordCheckBox.Checked = True Then
                UsernameTextBox.Text = CurrentItem.GetValue("Username", "")
                PasswordTextBox.Text = CurrentItem.GetValue("Password", "")
            Else
                UsernameTextBox.Text = ""
                PasswordTextBox.Text = ""
            End If

            'Parametri custom
            CustomParamsTextBox.Text = CurrentItem.GetValue("CustomParams", "")

        Else
            'No?! Allora valori standard
            UsernameAndPasswordCheckBox.Checked = False
            UsernameTextBox.Text = ""
            PasswordTextBox.Text = ""
            CustomParamsTextBox.Text = ""

        End If

    End Sub
#End Region

End Class
End Namespace
