<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TermConfigDialog
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TermConfigDialog))
        Dim CodesListViewGroup As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Codici", System.Windows.Forms.HorizontalAlignment.Left)
        Dim IDListViewGroup As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("ID", System.Windows.Forms.HorizontalAlignment.Left)
        Dim DateTimeListViewGroup As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Data/ora", System.Windows.Forms.HorizontalAlignment.Left)
        Dim OtherListViewGroup As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Altro", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ShiftListViewGroup As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Turnazione", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"{AutoSense}", "Autorilevazione del senso della timbratura. True = Entrata, False = Uscita"}, -1, System.Drawing.Color.Empty, System.Drawing.Color.Empty, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"{DateTime}", "Data e ora della timbratura"}, -1, System.Drawing.Color.Empty, System.Drawing.Color.Empty, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"{Direction}", "Direzione timbratura turnazione automatica (se abilitata l'opzione). ""I"" = IN, ""O"" = OUT, NULL = non impostato"}, -1, System.Drawing.Color.Empty, System.Drawing.Color.Empty, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Dim ListViewItem4 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"{Function}", "Codice del tasto funzione con cui è stata effettuata la timbratura"}, -1, System.Drawing.Color.Empty, System.Drawing.Color.Empty, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Dim ListViewItem5 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"{Now}", "Data/ora corrente"}, -1, System.Drawing.Color.Empty, System.Drawing.Color.Empty, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Dim ListViewItem6 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"{ReceiveDate}", "Data/ora in cui è stata ricevuta sul PC la timbratura"}, -1, System.Drawing.Color.Empty, System.Drawing.Color.Empty, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Dim ListViewItem7 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"{RefDate}", "Data di riferimento della timbratura, se abilitata identificazione turno automatica"}, -1, System.Drawing.Color.Empty, System.Drawing.Color.Empty, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Dim ListViewItem8 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"{Source}", "Sorgente della timbratura: 0=tastiera, 1=impronta, 3=RFID"}, -1, System.Drawing.Color.Empty, System.Drawing.Color.Empty, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Dim ListViewItem9 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"{TermCode}", "Codice del terminale"}, -1, System.Drawing.Color.Empty, System.Drawing.Color.Empty, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Dim ListViewItem10 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"{TermCodeAsNum}", "Codice del terminale in versione numerica (formattabile)"}, -1, System.Drawing.Color.Empty, System.Drawing.Color.Empty, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Dim ListViewItem11 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"{TermID}", "ID del terminale da cui è stata scaricata la timbratura"}, -1, System.Drawing.Color.Empty, System.Drawing.Color.Empty, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Dim ListViewItem12 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"{TermName}", "Nome descrittivo del terminale"}, -1, System.Drawing.Color.Empty, System.Drawing.Color.Empty, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Dim ListViewItem13 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"{TimbID}", "ID del record di timbratura"}, -1, System.Drawing.Color.Empty, System.Drawing.Color.Empty, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Dim ListViewItem14 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"{UserCode}", "Codice dell'utente che ha timbrato"}, -1, System.Drawing.Color.Empty, System.Drawing.Color.Empty, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Dim ListViewItem15 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"{UserID}", "ID dell'utente che ha timbrato"}, -1, System.Drawing.Color.Empty, System.Drawing.Color.Empty, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Dim ListViewItem16 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"{UserName}", "Nome dell'utente che ha timbrato"}, -1, System.Drawing.Color.Empty, System.Drawing.Color.Empty, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Dim ListViewItem17 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"{UserNumCode}", "Codice dell'utente che ha timbrato in versione numerica (formattabile)"}, -1, System.Drawing.Color.Empty, System.Drawing.Color.Empty, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Dim ListViewItem18 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"{UserSurname}", "Cognome dell'utente che ha timbrato"}, -1, System.Drawing.Color.Empty, System.Drawing.Color.Empty, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Dim ListViewItem19 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"{WeekDay}", "Giorno della settimana (0=domenica, 1=lunedi, ... , 6=sabato)"}, -1, System.Drawing.Color.Empty, System.Drawing.Color.Empty, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Dim ListViewItem20 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"{WorkCode}", "Codice lavoro opzionalmente inserito alla timbratura"}, -1, System.Drawing.Color.Empty, System.Drawing.Color.Empty, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.OKBtn = New System.Windows.Forms.Button()
        Me.DefaultButton = New System.Windows.Forms.Button()
        Me.FieldsPanel = New System.Windows.Forms.Panel()
        Me.Tabs = New System.Windows.Forms.TabControl()
        Me.TermTabPage = New System.Windows.Forms.TabPage()
        Me.DiscardTimbsWarningLabel = New System.Windows.Forms.Label()
        Me.DiscardTimbsCheckBox = New System.Windows.Forms.CheckBox()
        Me.WorkcodeMandatoryCheckBox = New System.Windows.Forms.CheckBox()
        Me.TermOfflineLabel = New System.Windows.Forms.Label()
        Me.DisplayStandbyTimeTrackBar = New System.Windows.Forms.TrackBar()
        Me.DisplayStandbyTimeLabel = New System.Windows.Forms.Label()
        Me.PinTextBox = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TCPRadioButton = New System.Windows.Forms.RadioButton()
        Me.UDPRadioButton = New System.Windows.Forms.RadioButton()
        Me.ProtocolLabel = New System.Windows.Forms.Label()
        Me.TermCodeTextBox = New System.Windows.Forms.TextBox()
        Me.TermNameTextBox = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.FunctionKeyMandatoryCheckBox = New System.Windows.Forms.CheckBox()
        Me.FingerprintEnableCheckBox = New System.Windows.Forms.CheckBox()
        Me.BellDurationTrackBar = New System.Windows.Forms.TrackBar()
        Me.RFIDEnableCheckBox = New System.Windows.Forms.CheckBox()
        Me.BellDurationLabel = New System.Windows.Forms.Label()
        Me.KeyBeepCheckBox = New System.Windows.Forms.CheckBox()
        Me.PowerKeyLockCheckBox = New System.Windows.Forms.CheckBox()
        Me.TimbFilterNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.FingerPlusRFIDCheckBox = New System.Windows.Forms.CheckBox()
        Me.TimbFilterLabel = New System.Windows.Forms.Label()
        Me.VoiceFeedCheckBox = New System.Windows.Forms.CheckBox()
        Me.FingerprintsShowComboBox = New System.Windows.Forms.ComboBox()
        Me.VolumeLabel = New System.Windows.Forms.Label()
        Me.FingerprintsShowLabel = New System.Windows.Forms.Label()
        Me.VolumeComboBox = New System.Windows.Forms.ComboBox()
        Me.FPSensitivityComboBox = New System.Windows.Forms.ComboBox()
        Me.FPSensitivityLabel = New System.Windows.Forms.Label()
        Me.ExportTabPage = New System.Windows.Forms.TabPage()
        Me.TimbExportCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ExportPanel = New System.Windows.Forms.Panel()
        Me.RecordFormatTemplatesComboBox = New System.Windows.Forms.ComboBox()
        Me.ParamsListView = New System.Windows.Forms.ListView()
        Me.FieldName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.FieldDescription = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.RecordExampleTextBox = New System.Windows.Forms.TextBox()
        Me.RecordFormatTextBox = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ExportFilenameBrowseButton = New System.Windows.Forms.Button()
        Me.ExportFilenameTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabsImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.WaitLabel = New System.Windows.Forms.Label()
        Me.ToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.LoadTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ExportSaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ContactRelayConfigComboBox = New System.Windows.Forms.ComboBox()
        Me.Panel1.SuspendLayout()
        Me.FieldsPanel.SuspendLayout()
        Me.Tabs.SuspendLayout()
        Me.TermTabPage.SuspendLayout()
        CType(Me.DisplayStandbyTimeTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BellDurationTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TimbFilterNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ExportTabPage.SuspendLayout()
        Me.ExportPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CancelBtn)
        Me.Panel1.Controls.Add(Me.OKBtn)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 680)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(463, 60)
        Me.Panel1.TabIndex = 0
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Image = My.Resources.Resources.Cancel24
        Me.CancelBtn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CancelBtn.Location = New System.Drawing.Point(326, 6)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(134, 51)
        Me.CancelBtn.TabIndex = 1
        Me.CancelBtn.Text = "Annulla"
        Me.CancelBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'OKBtn
        '
        Me.OKBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKBtn.Image = My.Resources.Resources.Spunta24
        Me.OKBtn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.OKBtn.Location = New System.Drawing.Point(186, 6)
        Me.OKBtn.Name = "OKBtn"
        Me.OKBtn.Size = New System.Drawing.Size(134, 51)
        Me.OKBtn.TabIndex = 0
        Me.OKBtn.Text = "OK"
        Me.OKBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.OKBtn.UseVisualStyleBackColor = True
        '
        'DefaultButton
        '
        Me.DefaultButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DefaultButton.Location = New System.Drawing.Point(242, 625)
        Me.DefaultButton.Name = "DefaultButton"
        Me.DefaultButton.Size = New System.Drawing.Size(208, 23)
        Me.DefaultButton.TabIndex = 19
        Me.DefaultButton.Text = "Ripristina valori di default"
        Me.ToolTips.SetToolTip(Me.DefaultButton, "Imposta tutti i campi ai rispettivi valori di default")
        Me.DefaultButton.UseVisualStyleBackColor = True
        '
        'FieldsPanel
        '
        Me.FieldsPanel.Controls.Add(Me.Tabs)
        Me.FieldsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FieldsPanel.Location = New System.Drawing.Point(0, 0)
        Me.FieldsPanel.Name = "FieldsPanel"
        Me.FieldsPanel.Size = New System.Drawing.Size(463, 680)
        Me.FieldsPanel.TabIndex = 24
        '
        'Tabs
        '
        Me.Tabs.Controls.Add(Me.TermTabPage)
        Me.Tabs.Controls.Add(Me.ExportTabPage)
        Me.Tabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tabs.ImageList = Me.TabsImageList
        Me.Tabs.Location = New System.Drawing.Point(0, 0)
        Me.Tabs.Name = "Tabs"
        Me.Tabs.SelectedIndex = 0
        Me.Tabs.Size = New System.Drawing.Size(463, 680)
        Me.Tabs.TabIndex = 15
        '
        'TermTabPage
        '
        Me.TermTabPage.AutoScroll = True
        Me.TermTabPage.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.TermTabPage.Controls.Add(Me.ContactRelayConfigComboBox)
        Me.TermTabPage.Controls.Add(Me.Label9)
        Me.TermTabPage.Controls.Add(Me.DiscardTimbsWarningLabel)
        Me.TermTabPage.Controls.Add(Me.DiscardTimbsCheckBox)
        Me.TermTabPage.Controls.Add(Me.WorkcodeMandatoryCheckBox)
        Me.TermTabPage.Controls.Add(Me.TermOfflineLabel)
        Me.TermTabPage.Controls.Add(Me.DisplayStandbyTimeTrackBar)
        Me.TermTabPage.Controls.Add(Me.DisplayStandbyTimeLabel)
        Me.TermTabPage.Controls.Add(Me.PinTextBox)
        Me.TermTabPage.Controls.Add(Me.Label8)
        Me.TermTabPage.Controls.Add(Me.TCPRadioButton)
        Me.TermTabPage.Controls.Add(Me.UDPRadioButton)
        Me.TermTabPage.Controls.Add(Me.ProtocolLabel)
        Me.TermTabPage.Controls.Add(Me.TermCodeTextBox)
        Me.TermTabPage.Controls.Add(Me.TermNameTextBox)
        Me.TermTabPage.Controls.Add(Me.Label7)
        Me.TermTabPage.Controls.Add(Me.Label5)
        Me.TermTabPage.Controls.Add(Me.FunctionKeyMandatoryCheckBox)
        Me.TermTabPage.Controls.Add(Me.DefaultButton)
        Me.TermTabPage.Controls.Add(Me.FingerprintEnableCheckBox)
        Me.TermTabPage.Controls.Add(Me.BellDurationTrackBar)
        Me.TermTabPage.Controls.Add(Me.RFIDEnableCheckBox)
        Me.TermTabPage.Controls.Add(Me.BellDurationLabel)
        Me.TermTabPage.Controls.Add(Me.KeyBeepCheckBox)
        Me.TermTabPage.Controls.Add(Me.PowerKeyLockCheckBox)
        Me.TermTabPage.Controls.Add(Me.TimbFilterNumericUpDown)
        Me.TermTabPage.Controls.Add(Me.FingerPlusRFIDCheckBox)
        Me.TermTabPage.Controls.Add(Me.TimbFilterLabel)
        Me.TermTabPage.Controls.Add(Me.VoiceFeedCheckBox)
        Me.TermTabPage.Controls.Add(Me.FingerprintsShowComboBox)
        Me.TermTabPage.Controls.Add(Me.VolumeLabel)
        Me.TermTabPage.Controls.Add(Me.FingerprintsShowLabel)
        Me.TermTabPage.Controls.Add(Me.VolumeComboBox)
        Me.TermTabPage.Controls.Add(Me.FPSensitivityComboBox)
        Me.TermTabPage.Controls.Add(Me.FPSensitivityLabel)
        Me.TermTabPage.ImageKey = "TermConfig"
        Me.TermTabPage.Location = New System.Drawing.Point(4, 23)
        Me.TermTabPage.Name = "TermTabPage"
        Me.TermTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.TermTabPage.Size = New System.Drawing.Size(455, 653)
        Me.TermTabPage.TabIndex = 0
        Me.TermTabPage.Text = "Terminale"
        '
        'DiscardTimbsWarningLabel
        '
        Me.DiscardTimbsWarningLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DiscardTimbsWarningLabel.BackColor = System.Drawing.Color.Red
        Me.DiscardTimbsWarningLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DiscardTimbsWarningLabel.ForeColor = System.Drawing.Color.White
        Me.DiscardTimbsWarningLabel.Location = New System.Drawing.Point(6, 433)
        Me.DiscardTimbsWarningLabel.Name = "DiscardTimbsWarningLabel"
        Me.DiscardTimbsWarningLabel.Size = New System.Drawing.Size(443, 23)
        Me.DiscardTimbsWarningLabel.TabIndex = 28
        Me.DiscardTimbsWarningLabel.Text = "ATTENZIONE! LE TIMBRATURE SCARICATE SARANNO SCARTATE!"
        Me.DiscardTimbsWarningLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.DiscardTimbsWarningLabel.Visible = False
        '
        'DiscardTimbsCheckBox
        '
        Me.DiscardTimbsCheckBox.AutoSize = True
        Me.DiscardTimbsCheckBox.Location = New System.Drawing.Point(9, 413)
        Me.DiscardTimbsCheckBox.Name = "DiscardTimbsCheckBox"
        Me.DiscardTimbsCheckBox.Size = New System.Drawing.Size(105, 17)
        Me.DiscardTimbsCheckBox.TabIndex = 27
        Me.DiscardTimbsCheckBox.Text = "Ignora timbrature"
        Me.DiscardTimbsCheckBox.UseVisualStyleBackColor = True
        '
        'WorkcodeMandatoryCheckBox
        '
        Me.WorkcodeMandatoryCheckBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WorkcodeMandatoryCheckBox.AutoSize = True
        Me.WorkcodeMandatoryCheckBox.Location = New System.Drawing.Point(9, 390)
        Me.WorkcodeMandatoryCheckBox.Name = "WorkcodeMandatoryCheckBox"
        Me.WorkcodeMandatoryCheckBox.Size = New System.Drawing.Size(184, 17)
        Me.WorkcodeMandatoryCheckBox.TabIndex = 16
        Me.WorkcodeMandatoryCheckBox.Text = "Obbliga selezione ordine di lavoro"
        Me.ToolTips.SetToolTip(Me.WorkcodeMandatoryCheckBox, "Se selezionata questa opzione ad ogni timbratura sarà necessario scegliere l'ordi" &
        "ne di lavoro (WorkCode) dall'elenco per poter timbrare.")
        Me.WorkcodeMandatoryCheckBox.UseVisualStyleBackColor = True
        '
        'TermOfflineLabel
        '
        Me.TermOfflineLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TermOfflineLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TermOfflineLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TermOfflineLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TermOfflineLabel.ForeColor = System.Drawing.Color.Black
        Me.TermOfflineLabel.Location = New System.Drawing.Point(122, 280)
        Me.TermOfflineLabel.Name = "TermOfflineLabel"
        Me.TermOfflineLabel.Size = New System.Drawing.Size(211, 93)
        Me.TermOfflineLabel.TabIndex = 26
        Me.TermOfflineLabel.Text = "TERMINALE NON RAGGIUNGIBILE"
        Me.TermOfflineLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TermOfflineLabel.Visible = False
        '
        'DisplayStandbyTimeTrackBar
        '
        Me.DisplayStandbyTimeTrackBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DisplayStandbyTimeTrackBar.LargeChange = 10
        Me.DisplayStandbyTimeTrackBar.Location = New System.Drawing.Point(9, 574)
        Me.DisplayStandbyTimeTrackBar.Maximum = 300
        Me.DisplayStandbyTimeTrackBar.Name = "DisplayStandbyTimeTrackBar"
        Me.DisplayStandbyTimeTrackBar.Size = New System.Drawing.Size(441, 45)
        Me.DisplayStandbyTimeTrackBar.TabIndex = 18
        Me.DisplayStandbyTimeTrackBar.TickFrequency = 10
        Me.ToolTips.SetToolTip(Me.DisplayStandbyTimeTrackBar, "Specifica dopo quanto tempo di inattività viene spento il display del terminale. " &
        "Impostare a zero per non spegnere mai.")
        '
        'DisplayStandbyTimeLabel
        '
        Me.DisplayStandbyTimeLabel.AutoSize = True
        Me.DisplayStandbyTimeLabel.Location = New System.Drawing.Point(6, 558)
        Me.DisplayStandbyTimeLabel.Name = "DisplayStandbyTimeLabel"
        Me.DisplayStandbyTimeLabel.Size = New System.Drawing.Size(105, 13)
        Me.DisplayStandbyTimeLabel.TabIndex = 24
        Me.DisplayStandbyTimeLabel.Tag = "Spegni display dopo: {0}"
        Me.DisplayStandbyTimeLabel.Text = "Spegni display dopo:"
        '
        'PinTextBox
        '
        Me.PinTextBox.Location = New System.Drawing.Point(143, 91)
        Me.PinTextBox.MaxLength = 6
        Me.PinTextBox.Name = "PinTextBox"
        Me.PinTextBox.Size = New System.Drawing.Size(146, 20)
        Me.PinTextBox.TabIndex = 4
        Me.ToolTips.SetToolTip(Me.PinTextBox, "Pin numerico utilizzato per proteggere la comunicazione con questo terminale. Alt" &
        "ri PC potranno comunicare con questo dispositivo solo conoscendo il pin impostat" &
        "o. Lasciare vuoto per ""nessun pin""")
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 94)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(110, 13)
        Me.Label8.TabIndex = 23
        Me.Label8.Text = "Pin di comunicazione:"
        '
        'TCPRadioButton
        '
        Me.TCPRadioButton.AutoSize = True
        Me.TCPRadioButton.Location = New System.Drawing.Point(197, 68)
        Me.TCPRadioButton.Name = "TCPRadioButton"
        Me.TCPRadioButton.Size = New System.Drawing.Size(46, 17)
        Me.TCPRadioButton.TabIndex = 3
        Me.TCPRadioButton.TabStop = True
        Me.TCPRadioButton.Text = "TCP"
        Me.ToolTips.SetToolTip(Me.TCPRadioButton, "Protocollo di comunicazione TCP. Più lento ma più affidabile ed in grado di comun" &
        "icare meglio tramite internet. Se non si hanno problemi con i terminali locali la" &
        "sciare UDP")
        Me.TCPRadioButton.UseVisualStyleBackColor = True
        '
        'UDPRadioButton
        '
        Me.UDPRadioButton.AutoSize = True
        Me.UDPRadioButton.Location = New System.Drawing.Point(143, 68)
        Me.UDPRadioButton.Name = "UDPRadioButton"
        Me.UDPRadioButton.Size = New System.Drawing.Size(48, 17)
        Me.UDPRadioButton.TabIndex = 2
        Me.UDPRadioButton.TabStop = True
        Me.UDPRadioButton.Text = "UDP"
        Me.ToolTips.SetToolTip(Me.UDPRadioButton, "Protocollo di comunicazione UDP, più leggero e veloce. Se non si hanno esigenze p" &
        "articolari lasciare questa opzione")
        Me.UDPRadioButton.UseVisualStyleBackColor = True
        '
        'ProtocolLabel
        '
        Me.ProtocolLabel.AutoSize = True
        Me.ProtocolLabel.Location = New System.Drawing.Point(6, 70)
        Me.ProtocolLabel.Name = "ProtocolLabel"
        Me.ProtocolLabel.Size = New System.Drawing.Size(131, 13)
        Me.ProtocolLabel.TabIndex = 20
        Me.ProtocolLabel.Text = "Protocollo comunicazione:"
        '
        'TermCodeTextBox
        '
        Me.TermCodeTextBox.Location = New System.Drawing.Point(143, 38)
        Me.TermCodeTextBox.MaxLength = 50
        Me.TermCodeTextBox.Name = "TermCodeTextBox"
        Me.TermCodeTextBox.Size = New System.Drawing.Size(146, 20)
        Me.TermCodeTextBox.TabIndex = 1
        '
        'TermNameTextBox
        '
        Me.TermNameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TermNameTextBox.Location = New System.Drawing.Point(143, 12)
        Me.TermNameTextBox.MaxLength = 50
        Me.TermNameTextBox.Name = "TermNameTextBox"
        Me.TermNameTextBox.Size = New System.Drawing.Size(304, 20)
        Me.TermNameTextBox.TabIndex = 0
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 41)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(43, 13)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Codice:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 12)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(38, 13)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "Nome:"
        '
        'FunctionKeyMandatoryCheckBox
        '
        Me.FunctionKeyMandatoryCheckBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FunctionKeyMandatoryCheckBox.AutoSize = True
        Me.FunctionKeyMandatoryCheckBox.Location = New System.Drawing.Point(9, 367)
        Me.FunctionKeyMandatoryCheckBox.Name = "FunctionKeyMandatoryCheckBox"
        Me.FunctionKeyMandatoryCheckBox.Size = New System.Drawing.Size(246, 17)
        Me.FunctionKeyMandatoryCheckBox.TabIndex = 15
        Me.FunctionKeyMandatoryCheckBox.Text = "Obbliga selezione tasto funzione alla timbratura"
        Me.ToolTips.SetToolTip(Me.FunctionKeyMandatoryCheckBox, resources.GetString("FunctionKeyMandatoryCheckBox.ToolTip"))
        Me.FunctionKeyMandatoryCheckBox.UseVisualStyleBackColor = True
        '
        'FingerprintEnableCheckBox
        '
        Me.FingerprintEnableCheckBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FingerprintEnableCheckBox.AutoSize = True
        Me.FingerprintEnableCheckBox.Location = New System.Drawing.Point(9, 117)
        Me.FingerprintEnableCheckBox.Name = "FingerprintEnableCheckBox"
        Me.FingerprintEnableCheckBox.Size = New System.Drawing.Size(161, 17)
        Me.FingerprintEnableCheckBox.TabIndex = 5
        Me.FingerprintEnableCheckBox.Text = "Abilita lettore impronte digitali"
        Me.ToolTips.SetToolTip(Me.FingerprintEnableCheckBox, "Tramite questa opzione è possibile abilitare / disabilitare il lettore di impront" &
        "e digitali presente sul terminale")
        Me.FingerprintEnableCheckBox.UseVisualStyleBackColor = True
        '
        'BellDurationTrackBar
        '
        Me.BellDurationTrackBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BellDurationTrackBar.LargeChange = 1
        Me.BellDurationTrackBar.Location = New System.Drawing.Point(9, 510)
        Me.BellDurationTrackBar.Maximum = 100
        Me.BellDurationTrackBar.Minimum = 1
        Me.BellDurationTrackBar.Name = "BellDurationTrackBar"
        Me.BellDurationTrackBar.Size = New System.Drawing.Size(441, 45)
        Me.BellDurationTrackBar.TabIndex = 17
        Me.ToolTips.SetToolTip(Me.BellDurationTrackBar, "Specifica la durata della campana/sirena, in secondi")
        Me.BellDurationTrackBar.Value = 13
        '
        'RFIDEnableCheckBox
        '
        Me.RFIDEnableCheckBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RFIDEnableCheckBox.AutoSize = True
        Me.RFIDEnableCheckBox.Location = New System.Drawing.Point(9, 140)
        Me.RFIDEnableCheckBox.Name = "RFIDEnableCheckBox"
        Me.RFIDEnableCheckBox.Size = New System.Drawing.Size(114, 17)
        Me.RFIDEnableCheckBox.TabIndex = 6
        Me.RFIDEnableCheckBox.Text = "Abilita lettore RFID"
        Me.ToolTips.SetToolTip(Me.RFIDEnableCheckBox, "Tramite questa opzione è possibile abilitare / disabilitare il lettore di tag RFI" &
        "D presente sul terminale")
        Me.RFIDEnableCheckBox.UseVisualStyleBackColor = True
        '
        'BellDurationLabel
        '
        Me.BellDurationLabel.AutoSize = True
        Me.BellDurationLabel.Location = New System.Drawing.Point(6, 494)
        Me.BellDurationLabel.Name = "BellDurationLabel"
        Me.BellDurationLabel.Size = New System.Drawing.Size(102, 13)
        Me.BellDurationLabel.TabIndex = 13
        Me.BellDurationLabel.Tag = "Durata sirena: {0} sec"
        Me.BellDurationLabel.Text = "Durata sirena: 0 sec"
        '
        'KeyBeepCheckBox
        '
        Me.KeyBeepCheckBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KeyBeepCheckBox.AutoSize = True
        Me.KeyBeepCheckBox.Location = New System.Drawing.Point(9, 313)
        Me.KeyBeepCheckBox.Name = "KeyBeepCheckBox"
        Me.KeyBeepCheckBox.Size = New System.Drawing.Size(178, 17)
        Me.KeyBeepCheckBox.TabIndex = 13
        Me.KeyBeepCheckBox.Text = "Segnale acustico pressione tasti"
        Me.ToolTips.SetToolTip(Me.KeyBeepCheckBox, "Se selezionata questa opzione alla pressione dei tasti del terminale verrà emesso" &
        " un segnale acustico." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Se deselezionata la pressione non genererà alcun suono")
        Me.KeyBeepCheckBox.UseVisualStyleBackColor = True
        '
        'PowerKeyLockCheckBox
        '
        Me.PowerKeyLockCheckBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PowerKeyLockCheckBox.AutoSize = True
        Me.PowerKeyLockCheckBox.Location = New System.Drawing.Point(9, 240)
        Me.PowerKeyLockCheckBox.Name = "PowerKeyLockCheckBox"
        Me.PowerKeyLockCheckBox.Size = New System.Drawing.Size(148, 17)
        Me.PowerKeyLockCheckBox.TabIndex = 10
        Me.PowerKeyLockCheckBox.Text = "Blocco tasto spegnimento"
        Me.ToolTips.SetToolTip(Me.PowerKeyLockCheckBox, "Se si attiva questa opzione non sarò più possibile spegnere il terminale tenendo " &
        "premuto il tasto apposito")
        Me.PowerKeyLockCheckBox.UseVisualStyleBackColor = True
        '
        'TimbFilterNumericUpDown
        '
        Me.TimbFilterNumericUpDown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TimbFilterNumericUpDown.Location = New System.Drawing.Point(191, 339)
        Me.TimbFilterNumericUpDown.Name = "TimbFilterNumericUpDown"
        Me.TimbFilterNumericUpDown.Size = New System.Drawing.Size(259, 20)
        Me.TimbFilterNumericUpDown.TabIndex = 14
        Me.ToolTips.SetToolTip(Me.TimbFilterNumericUpDown, "Specificare il tempo minimo in minuti tra una timbratura e la successiva, dello st" &
        "esso utente." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Prima di tale tempo l'utente non potrà timbrare nuovamente. Per disabilitare impostar" &
        "e a zero")
        '
        'FingerPlusRFIDCheckBox
        '
        Me.FingerPlusRFIDCheckBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FingerPlusRFIDCheckBox.AutoSize = True
        Me.FingerPlusRFIDCheckBox.Location = New System.Drawing.Point(9, 163)
        Me.FingerPlusRFIDCheckBox.Name = "FingerPlusRFIDCheckBox"
        Me.FingerPlusRFIDCheckBox.Size = New System.Drawing.Size(191, 17)
        Me.FingerPlusRFIDCheckBox.TabIndex = 7
        Me.FingerPlusRFIDCheckBox.Text = "Lettura combinata RFID + impronta"
        Me.ToolTips.SetToolTip(Me.FingerPlusRFIDCheckBox, resources.GetString("FingerPlusRFIDCheckBox.ToolTip"))
        Me.FingerPlusRFIDCheckBox.UseVisualStyleBackColor = True
        '
        'TimbFilterLabel
        '
        Me.TimbFilterLabel.AutoSize = True
        Me.TimbFilterLabel.Location = New System.Drawing.Point(6, 341)
        Me.TimbFilterLabel.Name = "TimbFilterLabel"
        Me.TimbFilterLabel.Size = New System.Drawing.Size(141, 13)
        Me.TimbFilterLabel.TabIndex = 12
        Me.TimbFilterLabel.Text = "Filtro doppie timbrature (min):"
        '
        'VoiceFeedCheckBox
        '
        Me.VoiceFeedCheckBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VoiceFeedCheckBox.AutoSize = True
        Me.VoiceFeedCheckBox.Location = New System.Drawing.Point(9, 290)
        Me.VoiceFeedCheckBox.Name = "VoiceFeedCheckBox"
        Me.VoiceFeedCheckBox.Size = New System.Drawing.Size(137, 17)
        Me.VoiceFeedCheckBox.TabIndex = 12
        Me.VoiceFeedCheckBox.Text = "Abilita feedback vocale"
        Me.ToolTips.SetToolTip(Me.VoiceFeedCheckBox, resources.GetString("VoiceFeedCheckBox.ToolTip"))
        Me.VoiceFeedCheckBox.UseVisualStyleBackColor = True
        '
        'FingerprintsShowComboBox
        '
        Me.FingerprintsShowComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FingerprintsShowComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FingerprintsShowComboBox.FormattingEnabled = True
        Me.FingerprintsShowComboBox.Location = New System.Drawing.Point(112, 213)
        Me.FingerprintsShowComboBox.Name = "FingerprintsShowComboBox"
        Me.FingerprintsShowComboBox.Size = New System.Drawing.Size(338, 21)
        Me.FingerprintsShowComboBox.TabIndex = 9
        Me.ToolTips.SetToolTip(Me.FingerprintsShowComboBox, "Seleziona quali informazioni mostrare quando si appoggia il dito sul lettore di im" &
        "pronte digitali del terminale")
        '
        'VolumeLabel
        '
        Me.VolumeLabel.AutoSize = True
        Me.VolumeLabel.Location = New System.Drawing.Point(6, 266)
        Me.VolumeLabel.Name = "VolumeLabel"
        Me.VolumeLabel.Size = New System.Drawing.Size(45, 13)
        Me.VolumeLabel.TabIndex = 6
        Me.VolumeLabel.Text = "Volume:"
        '
        'FingerprintsShowLabel
        '
        Me.FingerprintsShowLabel.AutoSize = True
        Me.FingerprintsShowLabel.Location = New System.Drawing.Point(6, 216)
        Me.FingerprintsShowLabel.Name = "FingerprintsShowLabel"
        Me.FingerprintsShowLabel.Size = New System.Drawing.Size(85, 13)
        Me.FingerprintsShowLabel.TabIndex = 10
        Me.FingerprintsShowLabel.Text = "Mostra impronte:"
        '
        'VolumeComboBox
        '
        Me.VolumeComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VolumeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.VolumeComboBox.FormattingEnabled = True
        Me.VolumeComboBox.Location = New System.Drawing.Point(112, 263)
        Me.VolumeComboBox.Name = "VolumeComboBox"
        Me.VolumeComboBox.Size = New System.Drawing.Size(338, 21)
        Me.VolumeComboBox.TabIndex = 11
        Me.ToolTips.SetToolTip(Me.VolumeComboBox, "Seleziona il volume di riproduzione dei suoni /voci del terminale")
        '
        'FPSensitivityComboBox
        '
        Me.FPSensitivityComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FPSensitivityComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FPSensitivityComboBox.FormattingEnabled = True
        Me.FPSensitivityComboBox.Location = New System.Drawing.Point(112, 186)
        Me.FPSensitivityComboBox.Name = "FPSensitivityComboBox"
        Me.FPSensitivityComboBox.Size = New System.Drawing.Size(338, 21)
        Me.FPSensitivityComboBox.TabIndex = 8
        Me.ToolTips.SetToolTip(Me.FPSensitivityComboBox, "Imposta il livello di sensibilità del lettore di impronte digitali presente sul t" &
        "erminale")
        '
        'FPSensitivityLabel
        '
        Me.FPSensitivityLabel.AutoSize = True
        Me.FPSensitivityLabel.Location = New System.Drawing.Point(6, 189)
        Me.FPSensitivityLabel.Name = "FPSensitivityLabel"
        Me.FPSensitivityLabel.Size = New System.Drawing.Size(100, 13)
        Me.FPSensitivityLabel.TabIndex = 8
        Me.FPSensitivityLabel.Text = "Sensibilità impronte:"
        '
        'ExportTabPage
        '
        Me.ExportTabPage.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ExportTabPage.Controls.Add(Me.TimbExportCheckBox)
        Me.ExportTabPage.Controls.Add(Me.Label2)
        Me.ExportTabPage.Controls.Add(Me.ExportPanel)
        Me.ExportTabPage.ImageKey = "Export"
        Me.ExportTabPage.Location = New System.Drawing.Point(4, 23)
        Me.ExportTabPage.Name = "ExportTabPage"
        Me.ExportTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.ExportTabPage.Size = New System.Drawing.Size(455, 611)
        Me.ExportTabPage.TabIndex = 1
        Me.ExportTabPage.Text = "Esportazione timbrature"
        '
        'TimbExportCheckBox
        '
        Me.TimbExportCheckBox.AutoSize = True
        Me.TimbExportCheckBox.Location = New System.Drawing.Point(8, 6)
        Me.TimbExportCheckBox.Name = "TimbExportCheckBox"
        Me.TimbExportCheckBox.Size = New System.Drawing.Size(111, 17)
        Me.TimbExportCheckBox.TabIndex = 5
        Me.TimbExportCheckBox.Text = "Esporta timbrature"
        Me.ToolTips.SetToolTip(Me.TimbExportCheckBox, "Selezionando questo flag, alla ricezione delle timbrature, sarà scritto automatica" &
        "mente il file di esportazione sotto configurato")
        Me.TimbExportCheckBox.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label2.Location = New System.Drawing.Point(26, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(421, 34)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Se si disattiva questa opzione le timbrature ricevute saranno memorizzate soltant" &
    "o nel database interno al programma. [default = SI]"
        '
        'ExportPanel
        '
        Me.ExportPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExportPanel.Controls.Add(Me.RecordFormatTemplatesComboBox)
        Me.ExportPanel.Controls.Add(Me.ParamsListView)
        Me.ExportPanel.Controls.Add(Me.Label6)
        Me.ExportPanel.Controls.Add(Me.Label4)
        Me.ExportPanel.Controls.Add(Me.RecordExampleTextBox)
        Me.ExportPanel.Controls.Add(Me.RecordFormatTextBox)
        Me.ExportPanel.Controls.Add(Me.Label3)
        Me.ExportPanel.Controls.Add(Me.ExportFilenameBrowseButton)
        Me.ExportPanel.Controls.Add(Me.ExportFilenameTextBox)
        Me.ExportPanel.Controls.Add(Me.Label1)
        Me.ExportPanel.Enabled = False
        Me.ExportPanel.Location = New System.Drawing.Point(8, 70)
        Me.ExportPanel.Name = "ExportPanel"
        Me.ExportPanel.Size = New System.Drawing.Size(439, 478)
        Me.ExportPanel.TabIndex = 7
        '
        'RecordFormatTemplatesComboBox
        '
        Me.RecordFormatTemplatesComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RecordFormatTemplatesComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RecordFormatTemplatesComboBox.FormattingEnabled = True
        Me.RecordFormatTemplatesComboBox.Location = New System.Drawing.Point(91, 45)
        Me.RecordFormatTemplatesComboBox.Name = "RecordFormatTemplatesComboBox"
        Me.RecordFormatTemplatesComboBox.Size = New System.Drawing.Size(348, 21)
        Me.RecordFormatTemplatesComboBox.TabIndex = 12
        Me.ToolTips.SetToolTip(Me.RecordFormatTemplatesComboBox, "Formati record preimpostati da utilizzare scrivendo il file di esportazione scelt" &
        "o sopra")
        '
        'ParamsListView
        '
        Me.ParamsListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ParamsListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.FieldName, Me.FieldDescription})
        CodesListViewGroup.Header = "Codici"
        CodesListViewGroup.Name = "CodesListViewGroup"
        IDListViewGroup.Header = "ID"
        IDListViewGroup.Name = "IDListViewGroup"
        DateTimeListViewGroup.Header = "Data/ora"
        DateTimeListViewGroup.Name = "DateTimeListViewGroup"
        OtherListViewGroup.Header = "Altro"
        OtherListViewGroup.Name = "OtherListViewGroup"
        ShiftListViewGroup.Header = "Turnazione"
        ShiftListViewGroup.Name = "ShiftListViewGroup"
        Me.ParamsListView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {CodesListViewGroup, IDListViewGroup, DateTimeListViewGroup, OtherListViewGroup, ShiftListViewGroup})
        Me.ParamsListView.HideSelection = False
        ListViewItem1.Group = OtherListViewGroup
        ListViewItem1.Tag = "{AutoSense:[IN ;OUT]}"
        ListViewItem1.UseItemStyleForSubItems = False
        ListViewItem2.Group = DateTimeListViewGroup
        ListViewItem2.Tag = "{DateTime:dd/MM/yyyy HH:mm:ss}"
        ListViewItem2.UseItemStyleForSubItems = False
        ListViewItem3.Group = ShiftListViewGroup
        ListViewItem3.Tag = "{Direction:[I;IN ;O;OUT]|   }"
        ListViewItem3.ToolTipText = "Valorizzato solo se l'opzione di identificazione automatica del turno è attiva, a" &
    "ltrimenti è nullo"
        ListViewItem3.UseItemStyleForSubItems = False
        ListViewItem4.Group = CodesListViewGroup
        ListViewItem4.Tag = "{Function:00}"
        ListViewItem4.UseItemStyleForSubItems = False
        ListViewItem5.Group = DateTimeListViewGroup
        ListViewItem5.Tag = "{Now:dd/MM/yyyy HH:mm:ss}"
        ListViewItem5.UseItemStyleForSubItems = False
        ListViewItem6.Group = DateTimeListViewGroup
        ListViewItem6.Tag = "{ReceiveDate:dd/MM/yyyy HH:mm:ss}"
        ListViewItem6.UseItemStyleForSubItems = False
        ListViewItem7.Group = ShiftListViewGroup
        ListViewItem7.Tag = "{RefDate:dd/MM/yyyy|          }"
        ListViewItem7.ToolTipText = "Valorizzato solo se l'opzione di identificazione automatica del turno è attiva, a" &
    "ltrimenti è nullo"
        ListViewItem7.UseItemStyleForSubItems = False
        ListViewItem8.Group = OtherListViewGroup
        ListViewItem8.UseItemStyleForSubItems = False
        ListViewItem9.Group = CodesListViewGroup
        ListViewItem9.UseItemStyleForSubItems = False
        ListViewItem10.Group = CodesListViewGroup
        ListViewItem10.Tag = "{TermCodeAsNum:00000}"
        ListViewItem10.UseItemStyleForSubItems = False
        ListViewItem11.Group = IDListViewGroup
        ListViewItem11.UseItemStyleForSubItems = False
        ListViewItem12.Group = OtherListViewGroup
        ListViewItem12.UseItemStyleForSubItems = False
        ListViewItem13.Group = IDListViewGroup
        ListViewItem13.UseItemStyleForSubItems = False
        ListViewItem14.Group = CodesListViewGroup
        ListViewItem14.UseItemStyleForSubItems = False
        ListViewItem15.Group = IDListViewGroup
        ListViewItem15.UseItemStyleForSubItems = False
        ListViewItem16.Group = OtherListViewGroup
        ListViewItem16.UseItemStyleForSubItems = False
        ListViewItem17.Group = CodesListViewGroup
        ListViewItem17.Tag = "{UserNumCode:00000}"
        ListViewItem17.UseItemStyleForSubItems = False
        ListViewItem18.Group = OtherListViewGroup
        ListViewItem18.UseItemStyleForSubItems = False
        ListViewItem19.Group = DateTimeListViewGroup
        ListViewItem19.UseItemStyleForSubItems = False
        ListViewItem20.Group = CodesListViewGroup
        ListViewItem20.UseItemStyleForSubItems = False
        Me.ParamsListView.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2, ListViewItem3, ListViewItem4, ListViewItem5, ListViewItem6, ListViewItem7, ListViewItem8, ListViewItem9, ListViewItem10, ListViewItem11, ListViewItem12, ListViewItem13, ListViewItem14, ListViewItem15, ListViewItem16, ListViewItem17, ListViewItem18, ListViewItem19, ListViewItem20})
        Me.ParamsListView.Location = New System.Drawing.Point(0, 139)
        Me.ParamsListView.MultiSelect = False
        Me.ParamsListView.Name = "ParamsListView"
        Me.ParamsListView.Size = New System.Drawing.Size(439, 339)
        Me.ParamsListView.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ParamsListView.TabIndex = 11
        Me.ToolTips.SetToolTip(Me.ParamsListView, "Campi disponibili per il formato record personalizzato. Trascinarli nella casella" &
        " sottostante al formato record per aggiungerli.")
        Me.ParamsListView.UseCompatibleStateImageBehavior = False
        Me.ParamsListView.View = System.Windows.Forms.View.Details
        '
        'FieldName
        '
        Me.FieldName.Text = "Parametro"
        Me.FieldName.Width = 116
        '
        'FieldDescription
        '
        Me.FieldDescription.Text = "Descrizione"
        Me.FieldDescription.Width = 380
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label6.Location = New System.Drawing.Point(0, 117)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(439, 19)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Elenco parametri disponibili (trascinabili nel formato record):"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(-2, 97)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(50, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Esempio:"
        '
        'RecordExampleTextBox
        '
        Me.RecordExampleTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RecordExampleTextBox.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RecordExampleTextBox.Location = New System.Drawing.Point(54, 94)
        Me.RecordExampleTextBox.Name = "RecordExampleTextBox"
        Me.RecordExampleTextBox.ReadOnly = True
        Me.RecordExampleTextBox.Size = New System.Drawing.Size(385, 20)
        Me.RecordExampleTextBox.TabIndex = 6
        Me.ToolTips.SetToolTip(Me.RecordExampleTextBox, "Esempio del record secondo il formato specificato")
        '
        'RecordFormatTextBox
        '
        Me.RecordFormatTextBox.AllowDrop = True
        Me.RecordFormatTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RecordFormatTextBox.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RecordFormatTextBox.Location = New System.Drawing.Point(0, 68)
        Me.RecordFormatTextBox.Name = "RecordFormatTextBox"
        Me.RecordFormatTextBox.Size = New System.Drawing.Size(439, 20)
        Me.RecordFormatTextBox.TabIndex = 5
        Me.RecordFormatTextBox.Tag = "{TermCodeAsNum:00}{UserNumCode:00000000}{DateTime:yyMMddHHmm}{WeekDay:0}{Function:" &
    "0}F{Function:00}"
        Me.RecordFormatTextBox.Text = "{TermCodeAsNum:00}{UserNumCode:00000000}{DateTime:yyMMddHHmm}{WeekDay:0}{Functio" &
    "n:0}F{Function:00}"
        Me.ToolTips.SetToolTip(Me.RecordFormatTextBox, resources.GetString("RecordFormatTextBox.ToolTip"))
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(4, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(81, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Formato record:"
        '
        'ExportFilenameBrowseButton
        '
        Me.ExportFilenameBrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExportFilenameBrowseButton.Image = My.Resources.Resources.Open16
        Me.ExportFilenameBrowseButton.Location = New System.Drawing.Point(413, 13)
        Me.ExportFilenameBrowseButton.Name = "ExportFilenameBrowseButton"
        Me.ExportFilenameBrowseButton.Size = New System.Drawing.Size(26, 26)
        Me.ExportFilenameBrowseButton.TabIndex = 3
        Me.ExportFilenameBrowseButton.UseVisualStyleBackColor = True
        '
        'ExportFilenameTextBox
        '
        Me.ExportFilenameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExportFilenameTextBox.Location = New System.Drawing.Point(0, 16)
        Me.ExportFilenameTextBox.Name = "ExportFilenameTextBox"
        Me.ExportFilenameTextBox.Size = New System.Drawing.Size(414, 20)
        Me.ExportFilenameTextBox.TabIndex = 2
        Me.ToolTips.SetToolTip(Me.ExportFilenameTextBox, resources.GetString("ExportFilenameTextBox.ToolTip"))
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(164, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Percorso esportazione timbrature:"
        '
        'TabsImageList
        '
        Me.TabsImageList.ImageStream = CType(resources.GetObject("TabsImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TabsImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.TabsImageList.Images.SetKeyName(0, "TermConfig")
        Me.TabsImageList.Images.SetKeyName(1, "Export")
        '
        'WaitLabel
        '
        Me.WaitLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.WaitLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.WaitLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.WaitLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WaitLabel.Image = My.Resources.Resources.Clock24
        Me.WaitLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.WaitLabel.Location = New System.Drawing.Point(109, 323)
        Me.WaitLabel.Name = "WaitLabel"
        Me.WaitLabel.Size = New System.Drawing.Size(245, 51)
        Me.WaitLabel.TabIndex = 3
        Me.WaitLabel.Text = "ATTENDERE..."
        Me.WaitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ToolTips
        '
        Me.ToolTips.IsBalloon = True
        Me.ToolTips.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTips.ToolTipTitle = "Informazioni sul campo"
        '
        'ExportSaveFileDialog
        '
        Me.ExportSaveFileDialog.DefaultExt = "txt"
        Me.ExportSaveFileDialog.Filter = "File di testo (*.txt)|*.txt|Tutti i file (*.*)|*.*"
        Me.ExportSaveFileDialog.Title = "File di esportazione"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 469)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(100, 13)
        Me.Label9.TabIndex = 29
        Me.Label9.Text = "Configurazione relè:"
        '
        'ContactRelayConfigComboBox
        '
        Me.ContactRelayConfigComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ContactRelayConfigComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ContactRelayConfigComboBox.FormattingEnabled = True
        Me.ContactRelayConfigComboBox.Items.AddRange(New Object() {"Contatto elettroserratura", "Sirena"})
        Me.ContactRelayConfigComboBox.Location = New System.Drawing.Point(112, 466)
        Me.ContactRelayConfigComboBox.Name = "ContactRelayConfigComboBox"
        Me.ContactRelayConfigComboBox.Size = New System.Drawing.Size(338, 21)
        Me.ContactRelayConfigComboBox.TabIndex = 30
        '
        'TermConfigDialog
        '
        Me.AcceptButton = Me.OKBtn
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(463, 740)
        Me.Controls.Add(Me.WaitLabel)
        Me.Controls.Add(Me.FieldsPanel)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(348, 480)
        Me.Name = "TermConfigDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configurazione terminale"
        Me.Panel1.ResumeLayout(False)
        Me.FieldsPanel.ResumeLayout(False)
        Me.Tabs.ResumeLayout(False)
        Me.TermTabPage.ResumeLayout(False)
        Me.TermTabPage.PerformLayout()
        CType(Me.DisplayStandbyTimeTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BellDurationTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TimbFilterNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ExportTabPage.ResumeLayout(False)
        Me.ExportTabPage.PerformLayout()
        Me.ExportPanel.ResumeLayout(False)
        Me.ExportPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents OKBtn As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents FieldsPanel As System.Windows.Forms.Panel
    Friend WithEvents KeyBeepCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RFIDEnableCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FingerprintEnableCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FingerPlusRFIDCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PowerKeyLockCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents VoiceFeedCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents VolumeLabel As System.Windows.Forms.Label
    Friend WithEvents VolumeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FPSensitivityComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FPSensitivityLabel As System.Windows.Forms.Label
    Friend WithEvents FingerprintsShowComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FingerprintsShowLabel As System.Windows.Forms.Label
    Friend WithEvents ToolTips As System.Windows.Forms.ToolTip
    Friend WithEvents WaitLabel As System.Windows.Forms.Label
    Friend WithEvents LoadTimer As System.Windows.Forms.Timer
    Friend WithEvents TimbFilterNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents TimbFilterLabel As System.Windows.Forms.Label
    Friend WithEvents DefaultButton As System.Windows.Forms.Button
    Friend WithEvents BellDurationTrackBar As System.Windows.Forms.TrackBar
    Friend WithEvents BellDurationLabel As System.Windows.Forms.Label
    Friend WithEvents Tabs As System.Windows.Forms.TabControl
    Friend WithEvents TermTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ExportTabPage As System.Windows.Forms.TabPage
    Friend WithEvents TabsImageList As System.Windows.Forms.ImageList
    Friend WithEvents TimbExportCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ExportPanel As System.Windows.Forms.Panel
    Friend WithEvents ParamsListView As System.Windows.Forms.ListView
    Friend WithEvents FieldName As System.Windows.Forms.ColumnHeader
    Friend WithEvents FieldDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents RecordExampleTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RecordFormatTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ExportFilenameBrowseButton As System.Windows.Forms.Button
    Friend WithEvents ExportFilenameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ExportSaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents FunctionKeyMandatoryCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TermCodeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TermNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents RecordFormatTemplatesComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TCPRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents UDPRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ProtocolLabel As System.Windows.Forms.Label
    Friend WithEvents PinTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents DisplayStandbyTimeTrackBar As System.Windows.Forms.TrackBar
    Friend WithEvents DisplayStandbyTimeLabel As System.Windows.Forms.Label
    Friend WithEvents TermOfflineLabel As System.Windows.Forms.Label
    Friend WithEvents WorkcodeMandatoryCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DiscardTimbsWarningLabel As System.Windows.Forms.Label
    Friend WithEvents DiscardTimbsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ContactRelayConfigComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
End Class
