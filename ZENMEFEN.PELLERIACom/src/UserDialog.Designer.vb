<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserDialog
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Not (components Is Nothing) Then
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
	'Non modificarla mediante l'editor del codice.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserDialog))
		Me.BottomPanel = New System.Windows.Forms.Panel
		Me.CancelBtn = New System.Windows.Forms.Button
		Me.OKBtn = New System.Windows.Forms.Button
		Me.UserPictureBox = New System.Windows.Forms.PictureBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.NameTextBox = New System.Windows.Forms.TextBox
		Me.CodeTextBox = New System.Windows.Forms.TextBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.SurnameTextBox = New System.Windows.Forms.TextBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.RFIDTextBox = New System.Windows.Forms.TextBox
		Me.Label4 = New System.Windows.Forms.Label
		Me.PasswordTextBox = New System.Windows.Forms.TextBox
		Me.Label5 = New System.Windows.Forms.Label
		Me.TypeComboBox = New System.Windows.Forms.ComboBox
		Me.Label6 = New System.Windows.Forms.Label
		Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
		Me.ExportCodeTextBox = New System.Windows.Forms.TextBox
		Me.GroupComboBox = New System.Windows.Forms.ComboBox
		Me.WarningProvider = New System.Windows.Forms.ErrorProvider(Me.components)
		Me.ActiveCheckBox = New System.Windows.Forms.CheckBox
		Me.FingerprintsLabel = New System.Windows.Forms.Label
		Me.FingerprintEnrollButton = New System.Windows.Forms.Button
		Me.DeleteFingerprintsButton = New System.Windows.Forms.Button
		Me.ExportCodeLabel = New System.Windows.Forms.Label
		Me.FieldsToolTips = New System.Windows.Forms.ToolTip(Me.components)
		Me.ReceiveFromDeviceButton = New System.Windows.Forms.Button
		Me.WebUsernameTextBox = New System.Windows.Forms.TextBox
		Me.LastAccessLabel = New System.Windows.Forms.Label
		Me.WebStatusLabel = New System.Windows.Forms.Label
		Me.WebPermissionsCheckedListBox = New System.Windows.Forms.CheckedListBox
		Me.WebPasswordResetButton = New System.Windows.Forms.Button
		Me.WebPasswordTextBox = New System.Windows.Forms.TextBox
		Me.Tabs = New System.Windows.Forms.TabControl
		Me.TermTabPage = New System.Windows.Forms.TabPage
		Me.MainTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
		Me.GroupLabel = New System.Windows.Forms.Label
		Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
		Me.SmartphoneTabPage = New System.Windows.Forms.TabPage
		Me.WebUsernameLabel = New System.Windows.Forms.Label
		Me.WebStatusGroupBox = New System.Windows.Forms.GroupBox
		Me.LastAccessTitleLabel = New System.Windows.Forms.Label
		Me.WebStatusTitleLabel = New System.Windows.Forms.Label
		Me.WebPermissionsLabel = New System.Windows.Forms.Label
		Me.WebPasswordLabel = New System.Windows.Forms.Label
		Me.TabsImageList = New System.Windows.Forms.ImageList(Me.components)
		Me.BottomPanel.SuspendLayout()
		CType(Me.UserPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.WarningProvider, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Tabs.SuspendLayout()
		Me.TermTabPage.SuspendLayout()
		Me.MainTableLayoutPanel.SuspendLayout()
		Me.TableLayoutPanel2.SuspendLayout()
		Me.SmartphoneTabPage.SuspendLayout()
		Me.WebStatusGroupBox.SuspendLayout()
		Me.SuspendLayout()
		'
		'BottomPanel
		'
		Me.BottomPanel.Controls.Add(Me.CancelBtn)
		Me.BottomPanel.Controls.Add(Me.OKBtn)
		Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.BottomPanel.Location = New System.Drawing.Point(0, 410)
		Me.BottomPanel.Name = "BottomPanel"
		Me.BottomPanel.Size = New System.Drawing.Size(555, 60)
		Me.BottomPanel.TabIndex = 1
		'
		'CancelBtn
		'
		Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.CancelBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CancelBtn.Image = My.Resources.Cancel32
		Me.CancelBtn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.CancelBtn.Location = New System.Drawing.Point(414, 3)
		Me.CancelBtn.Name = "CancelBtn"
		Me.CancelBtn.Size = New System.Drawing.Size(132, 46)
		Me.CancelBtn.TabIndex = 1
		Me.CancelBtn.Text = "Annulla"
		Me.CancelBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
		Me.FieldsToolTips.SetToolTip(Me.CancelBtn, "Annulla le modifiche effettuate ed esce")
		Me.CancelBtn.UseVisualStyleBackColor = True
		'
		'OKBtn
		'
		Me.OKBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.OKBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.OKBtn.Image = My.Resources.Spunta32
		Me.OKBtn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.OKBtn.Location = New System.Drawing.Point(276, 3)
		Me.OKBtn.Name = "OKBtn"
		Me.OKBtn.Size = New System.Drawing.Size(132, 46)
		Me.OKBtn.TabIndex = 0
		Me.OKBtn.Text = "OK"
		Me.OKBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
		Me.FieldsToolTips.SetToolTip(Me.OKBtn, "Salva le modifiche effettuate ed esce")
		Me.OKBtn.UseVisualStyleBackColor = True
		'
		'UserPictureBox
		'
		Me.UserPictureBox.BackColor = System.Drawing.SystemColors.GradientActiveCaption
		Me.UserPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.UserPictureBox.Dock = System.Windows.Forms.DockStyle.Left
		Me.UserPictureBox.Image = CType(resources.GetObject("UserPictureBox.Image"), System.Drawing.Image)
		Me.UserPictureBox.Location = New System.Drawing.Point(0, 0)
		Me.UserPictureBox.Name = "UserPictureBox"
		Me.UserPictureBox.Size = New System.Drawing.Size(130, 410)
		Me.UserPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
		Me.UserPictureBox.TabIndex = 1
		Me.UserPictureBox.TabStop = False
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.Location = New System.Drawing.Point(2, 31)
		Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(82, 31)
		Me.Label1.TabIndex = 2
		Me.Label1.Text = "Nome:"
		'
		'NameTextBox
		'
		Me.MainTableLayoutPanel.SetColumnSpan(Me.NameTextBox, 2)
		Me.NameTextBox.Dock = System.Windows.Forms.DockStyle.Fill
		Me.NameTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.WarningProvider.SetIconAlignment(Me.NameTextBox, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
		Me.ErrorProvider.SetIconAlignment(Me.NameTextBox, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
		Me.NameTextBox.Location = New System.Drawing.Point(88, 33)
		Me.NameTextBox.Margin = New System.Windows.Forms.Padding(2)
		Me.NameTextBox.MaxLength = 50
		Me.NameTextBox.Name = "NameTextBox"
		Me.NameTextBox.Size = New System.Drawing.Size(323, 26)
		Me.NameTextBox.TabIndex = 3
		Me.FieldsToolTips.SetToolTip(Me.NameTextBox, "Nome proprio dell'utente")
		'
		'CodeTextBox
		'
		Me.CodeTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.WarningProvider.SetIconAlignment(Me.CodeTextBox, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
		Me.ErrorProvider.SetIconAlignment(Me.CodeTextBox, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
		Me.CodeTextBox.Location = New System.Drawing.Point(88, 2)
		Me.CodeTextBox.Margin = New System.Windows.Forms.Padding(2)
		Me.CodeTextBox.MaxLength = 9
		Me.CodeTextBox.Name = "CodeTextBox"
		Me.CodeTextBox.Size = New System.Drawing.Size(191, 26)
		Me.CodeTextBox.TabIndex = 1
		Me.FieldsToolTips.SetToolTip(Me.CodeTextBox, "Codice che verrà inviato al terminale. Se si desidera timbrare tramite inserimento" & _
				" di cod. e password da tastiera è importante che sia numerico.")
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.Location = New System.Drawing.Point(2, 0)
		Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(82, 31)
		Me.Label2.TabIndex = 0
		Me.Label2.Text = "Codice:"
		'
		'SurnameTextBox
		'
		Me.MainTableLayoutPanel.SetColumnSpan(Me.SurnameTextBox, 2)
		Me.SurnameTextBox.Dock = System.Windows.Forms.DockStyle.Fill
		Me.SurnameTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.WarningProvider.SetIconAlignment(Me.SurnameTextBox, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
		Me.ErrorProvider.SetIconAlignment(Me.SurnameTextBox, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
		Me.SurnameTextBox.Location = New System.Drawing.Point(88, 64)
		Me.SurnameTextBox.Margin = New System.Windows.Forms.Padding(2)
		Me.SurnameTextBox.MaxLength = 50
		Me.SurnameTextBox.Name = "SurnameTextBox"
		Me.SurnameTextBox.Size = New System.Drawing.Size(323, 26)
		Me.SurnameTextBox.TabIndex = 5
		Me.FieldsToolTips.SetToolTip(Me.SurnameTextBox, "Cognome dell'utente")
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.Location = New System.Drawing.Point(2, 62)
		Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(82, 31)
		Me.Label3.TabIndex = 4
		Me.Label3.Text = "Cognome:"
		'
		'RFIDTextBox
		'
		Me.RFIDTextBox.Dock = System.Windows.Forms.DockStyle.Fill
		Me.RFIDTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.WarningProvider.SetIconAlignment(Me.RFIDTextBox, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
		Me.ErrorProvider.SetIconAlignment(Me.RFIDTextBox, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
		Me.RFIDTextBox.Location = New System.Drawing.Point(88, 95)
		Me.RFIDTextBox.Margin = New System.Windows.Forms.Padding(2)
		Me.RFIDTextBox.MaxLength = 20
		Me.RFIDTextBox.Name = "RFIDTextBox"
		Me.RFIDTextBox.Size = New System.Drawing.Size(287, 26)
		Me.RFIDTextBox.TabIndex = 7
		Me.FieldsToolTips.SetToolTip(Me.RFIDTextBox, "Codice RFID da associare all'utente, come viene letto dal terminale. Se non si des" & _
				"idera utilizzare lasciare vuoto il campo")
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.Location = New System.Drawing.Point(2, 93)
		Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(82, 31)
		Me.Label4.TabIndex = 6
		Me.Label4.Text = "RFID:"
		'
		'PasswordTextBox
		'
		Me.MainTableLayoutPanel.SetColumnSpan(Me.PasswordTextBox, 2)
		Me.PasswordTextBox.Dock = System.Windows.Forms.DockStyle.Fill
		Me.PasswordTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.WarningProvider.SetIconAlignment(Me.PasswordTextBox, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
		Me.ErrorProvider.SetIconAlignment(Me.PasswordTextBox, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
		Me.PasswordTextBox.Location = New System.Drawing.Point(88, 126)
		Me.PasswordTextBox.Margin = New System.Windows.Forms.Padding(2)
		Me.PasswordTextBox.MaxLength = 20
		Me.PasswordTextBox.Name = "PasswordTextBox"
		Me.PasswordTextBox.Size = New System.Drawing.Size(323, 26)
		Me.PasswordTextBox.TabIndex = 10
		Me.FieldsToolTips.SetToolTip(Me.PasswordTextBox, "Password con cui effettuare la timbrature tramite tastiera sul terminale o per ent" & _
				"rare nel menu, se amministratore.")
		Me.PasswordTextBox.UseSystemPasswordChar = True
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.Location = New System.Drawing.Point(2, 124)
		Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(82, 31)
		Me.Label5.TabIndex = 9
		Me.Label5.Text = "Password:"
		'
		'TypeComboBox
		'
		Me.MainTableLayoutPanel.SetColumnSpan(Me.TypeComboBox, 2)
		Me.TypeComboBox.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.TypeComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TypeComboBox.FormattingEnabled = True
		Me.ErrorProvider.SetIconAlignment(Me.TypeComboBox, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
		Me.WarningProvider.SetIconAlignment(Me.TypeComboBox, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
		Me.TypeComboBox.Location = New System.Drawing.Point(88, 157)
		Me.TypeComboBox.Margin = New System.Windows.Forms.Padding(2)
		Me.TypeComboBox.Name = "TypeComboBox"
		Me.TypeComboBox.Size = New System.Drawing.Size(323, 28)
		Me.TypeComboBox.TabIndex = 12
		Me.FieldsToolTips.SetToolTip(Me.TypeComboBox, "Tipo utente: se amministratore può anche accedere al menu del terminale per modif" & _
				"icarne i parametri ed inserire/modificare utenti/impronte")
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label6.Location = New System.Drawing.Point(2, 155)
		Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(82, 31)
		Me.Label6.TabIndex = 11
		Me.Label6.Text = "Tipo:"
		'
		'ErrorProvider
		'
		Me.ErrorProvider.ContainerControl = Me
		'
		'ExportCodeTextBox
		'
		Me.ExportCodeTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.WarningProvider.SetIconAlignment(Me.ExportCodeTextBox, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
		Me.ErrorProvider.SetIconAlignment(Me.ExportCodeTextBox, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
		Me.ExportCodeTextBox.Location = New System.Drawing.Point(88, 188)
		Me.ExportCodeTextBox.Margin = New System.Windows.Forms.Padding(2)
		Me.ExportCodeTextBox.MaxLength = 20
		Me.ExportCodeTextBox.Name = "ExportCodeTextBox"
		Me.ExportCodeTextBox.Size = New System.Drawing.Size(191, 26)
		Me.ExportCodeTextBox.TabIndex = 14
		Me.FieldsToolTips.SetToolTip(Me.ExportCodeTextBox, "Codice di esportazione. Se vuoto verrà usato il campo Codice. Se valorizzato, in f" & _
				"ase di esportazione, verrà utilizzato questo valore per identificare il codice d" & _
				"el dipendente.")
		'
		'GroupComboBox
		'
		Me.MainTableLayoutPanel.SetColumnSpan(Me.GroupComboBox, 2)
		Me.GroupComboBox.Dock = System.Windows.Forms.DockStyle.Fill
		Me.GroupComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.GroupComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GroupComboBox.FormattingEnabled = True
		Me.ErrorProvider.SetIconAlignment(Me.GroupComboBox, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
		Me.WarningProvider.SetIconAlignment(Me.GroupComboBox, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
		Me.GroupComboBox.Location = New System.Drawing.Point(88, 219)
		Me.GroupComboBox.Margin = New System.Windows.Forms.Padding(2)
		Me.GroupComboBox.Name = "GroupComboBox"
		Me.GroupComboBox.Size = New System.Drawing.Size(323, 28)
		Me.GroupComboBox.TabIndex = 16
		Me.FieldsToolTips.SetToolTip(Me.GroupComboBox, "Tipo utente: se amministratore può anche accedere al menu del terminale per modif" & _
				"icarne i parametri ed inserire/modificare utenti/impronte")
		'
		'WarningProvider
		'
		Me.WarningProvider.ContainerControl = Me
		Me.WarningProvider.Icon = CType(resources.GetObject("WarningProvider.Icon"), System.Drawing.Icon)
		'
		'ActiveCheckBox
		'
		Me.ActiveCheckBox.Checked = True
		Me.ActiveCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
		Me.ActiveCheckBox.Dock = System.Windows.Forms.DockStyle.Fill
		Me.ActiveCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ActiveCheckBox.Location = New System.Drawing.Point(88, 250)
		Me.ActiveCheckBox.Margin = New System.Windows.Forms.Padding(2)
		Me.ActiveCheckBox.Name = "ActiveCheckBox"
		Me.ActiveCheckBox.Size = New System.Drawing.Size(287, 27)
		Me.ActiveCheckBox.TabIndex = 17
		Me.ActiveCheckBox.Text = "Attivo"
		Me.FieldsToolTips.SetToolTip(Me.ActiveCheckBox, "Specifica se l'utente è attivo e verrà quindi inviato ai terminali oppure non è p" & _
				"iù attivo e rimane quindi come collegamento alle eventuali timbrature storiche")
		Me.ActiveCheckBox.UseVisualStyleBackColor = True
		'
		'FingerprintsLabel
		'
		Me.MainTableLayoutPanel.SetColumnSpan(Me.FingerprintsLabel, 3)
		Me.FingerprintsLabel.Dock = System.Windows.Forms.DockStyle.Fill
		Me.FingerprintsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FingerprintsLabel.Location = New System.Drawing.Point(2, 279)
		Me.FingerprintsLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.FingerprintsLabel.Name = "FingerprintsLabel"
		Me.FingerprintsLabel.Size = New System.Drawing.Size(409, 31)
		Me.FingerprintsLabel.TabIndex = 18
		Me.FingerprintsLabel.Text = "Questo utente non ha impronte associate"
		Me.FingerprintsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'FingerprintEnrollButton
		'
		Me.FingerprintEnrollButton.Dock = System.Windows.Forms.DockStyle.Fill
		Me.FingerprintEnrollButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FingerprintEnrollButton.Image = My.Resources.Fingerprint16
		Me.FingerprintEnrollButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.FingerprintEnrollButton.Location = New System.Drawing.Point(2, 2)
		Me.FingerprintEnrollButton.Margin = New System.Windows.Forms.Padding(2)
		Me.FingerprintEnrollButton.Name = "FingerprintEnrollButton"
		Me.FingerprintEnrollButton.Size = New System.Drawing.Size(200, 47)
		Me.FingerprintEnrollButton.TabIndex = 0
		Me.FingerprintEnrollButton.Text = "Acquisisci"
		Me.FingerprintEnrollButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
		Me.FieldsToolTips.SetToolTip(Me.FingerprintEnrollButton, "Permette di acquisire le impronte tramite lettore da banco USB")
		Me.FingerprintEnrollButton.UseVisualStyleBackColor = True
		'
		'DeleteFingerprintsButton
		'
		Me.DeleteFingerprintsButton.Dock = System.Windows.Forms.DockStyle.Fill
		Me.DeleteFingerprintsButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.DeleteFingerprintsButton.Image = My.Resources.NoAction16
		Me.DeleteFingerprintsButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.DeleteFingerprintsButton.Location = New System.Drawing.Point(206, 2)
		Me.DeleteFingerprintsButton.Margin = New System.Windows.Forms.Padding(2)
		Me.DeleteFingerprintsButton.Name = "DeleteFingerprintsButton"
		Me.DeleteFingerprintsButton.Size = New System.Drawing.Size(201, 47)
		Me.DeleteFingerprintsButton.TabIndex = 1
		Me.DeleteFingerprintsButton.Text = "Elimina tutte"
		Me.DeleteFingerprintsButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
		Me.FieldsToolTips.SetToolTip(Me.DeleteFingerprintsButton, "Elimina tutte le impronte associate a questo utente")
		Me.DeleteFingerprintsButton.UseVisualStyleBackColor = True
		'
		'ExportCodeLabel
		'
		Me.ExportCodeLabel.AutoSize = True
		Me.ExportCodeLabel.Dock = System.Windows.Forms.DockStyle.Fill
		Me.ExportCodeLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ExportCodeLabel.Location = New System.Drawing.Point(2, 186)
		Me.ExportCodeLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.ExportCodeLabel.Name = "ExportCodeLabel"
		Me.ExportCodeLabel.Size = New System.Drawing.Size(82, 31)
		Me.ExportCodeLabel.TabIndex = 13
		Me.ExportCodeLabel.Text = "Cod. esp.:"
		'
		'FieldsToolTips
		'
		Me.FieldsToolTips.IsBalloon = True
		Me.FieldsToolTips.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
		Me.FieldsToolTips.ToolTipTitle = "Informazioni campo"
		'
		'ReceiveFromDeviceButton
		'
		Me.ReceiveFromDeviceButton.Dock = System.Windows.Forms.DockStyle.Fill
		Me.ReceiveFromDeviceButton.Image = My.Resources.ArrowDown16
		Me.ReceiveFromDeviceButton.Location = New System.Drawing.Point(379, 95)
		Me.ReceiveFromDeviceButton.Margin = New System.Windows.Forms.Padding(2)
		Me.ReceiveFromDeviceButton.Name = "ReceiveFromDeviceButton"
		Me.ReceiveFromDeviceButton.Size = New System.Drawing.Size(32, 27)
		Me.ReceiveFromDeviceButton.TabIndex = 8
		Me.FieldsToolTips.SetToolTip(Me.ReceiveFromDeviceButton, "Usa un terminale di rete per leggere il codice RFID")
		Me.ReceiveFromDeviceButton.UseVisualStyleBackColor = True
		Me.ReceiveFromDeviceButton.Visible = False
		'
		'WebUsernameTextBox
		'
		Me.WebUsernameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.WebUsernameTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.WebUsernameTextBox.Location = New System.Drawing.Point(113, 7)
		Me.WebUsernameTextBox.Margin = New System.Windows.Forms.Padding(2)
		Me.WebUsernameTextBox.Name = "WebUsernameTextBox"
		Me.WebUsernameTextBox.ReadOnly = True
		Me.WebUsernameTextBox.Size = New System.Drawing.Size(299, 26)
		Me.WebUsernameTextBox.TabIndex = 7
		Me.FieldsToolTips.SetToolTip(Me.WebUsernameTextBox, "Nome utente con il quale l'utente deve effettuare il login alla pagina web di PELLERIA" & _
				"-Server")
		'
		'LastAccessLabel
		'
		Me.LastAccessLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.LastAccessLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LastAccessLabel.Location = New System.Drawing.Point(107, 50)
		Me.LastAccessLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.LastAccessLabel.Name = "LastAccessLabel"
		Me.LastAccessLabel.Size = New System.Drawing.Size(299, 31)
		Me.LastAccessLabel.TabIndex = 3
		Me.LastAccessLabel.Text = "nessun accesso"
		Me.LastAccessLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.FieldsToolTips.SetToolTip(Me.LastAccessLabel, "Mostra data/ora ed IP di provenienza dell'ultimo login dell'utente")
		'
		'WebStatusLabel
		'
		Me.WebStatusLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.WebStatusLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.WebStatusLabel.Location = New System.Drawing.Point(107, 18)
		Me.WebStatusLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.WebStatusLabel.Name = "WebStatusLabel"
		Me.WebStatusLabel.Size = New System.Drawing.Size(299, 24)
		Me.WebStatusLabel.TabIndex = 1
		Me.WebStatusLabel.Text = "-"
		Me.WebStatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.FieldsToolTips.SetToolTip(Me.WebStatusLabel, "Specifica se l'utente può accedere alle pagine web di PELLERIA-Server e, in caso negati" & _
				"vo, il motivo")
		'
		'WebPermissionsCheckedListBox
		'
		Me.WebPermissionsCheckedListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.WebPermissionsCheckedListBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.WebPermissionsCheckedListBox.FormattingEnabled = True
		Me.WebPermissionsCheckedListBox.Location = New System.Drawing.Point(113, 97)
		Me.WebPermissionsCheckedListBox.Margin = New System.Windows.Forms.Padding(2)
		Me.WebPermissionsCheckedListBox.Name = "WebPermissionsCheckedListBox"
		Me.WebPermissionsCheckedListBox.Size = New System.Drawing.Size(299, 172)
		Me.WebPermissionsCheckedListBox.TabIndex = 4
		Me.FieldsToolTips.SetToolTip(Me.WebPermissionsCheckedListBox, "Determina se l'utente può utilizzare le pagine web di PELLERIA-Server e quali funzioni" & _
				" siano a lui concesse")
		'
		'WebPasswordResetButton
		'
		Me.WebPasswordResetButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.WebPasswordResetButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.WebPasswordResetButton.Location = New System.Drawing.Point(238, 67)
		Me.WebPasswordResetButton.Margin = New System.Windows.Forms.Padding(2)
		Me.WebPasswordResetButton.Name = "WebPasswordResetButton"
		Me.WebPasswordResetButton.Size = New System.Drawing.Size(174, 26)
		Me.WebPasswordResetButton.TabIndex = 2
		Me.WebPasswordResetButton.Text = "Reimposta"
		Me.FieldsToolTips.SetToolTip(Me.WebPasswordResetButton, "Reimposta la password e la mostra, affinchè l'utente possa effettuare il primo lo" & _
				"gin. Al primo accesso verrà obbligato a impostare la sua password personale.")
		Me.WebPasswordResetButton.UseVisualStyleBackColor = True
		'
		'WebPasswordTextBox
		'
		Me.WebPasswordTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.WebPasswordTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.WebPasswordTextBox.Location = New System.Drawing.Point(113, 37)
		Me.WebPasswordTextBox.Margin = New System.Windows.Forms.Padding(2)
		Me.WebPasswordTextBox.Name = "WebPasswordTextBox"
		Me.WebPasswordTextBox.ReadOnly = True
		Me.WebPasswordTextBox.Size = New System.Drawing.Size(299, 26)
		Me.WebPasswordTextBox.TabIndex = 1
		Me.FieldsToolTips.SetToolTip(Me.WebPasswordTextBox, "Specifica se l'utente ha impostato la sua password. Visibile solo per la password" & _
				" del primo accesso, generata dal pulsante Reimposta.")
		'
		'Tabs
		'
		Me.Tabs.Controls.Add(Me.TermTabPage)
		Me.Tabs.Controls.Add(Me.SmartphoneTabPage)
		Me.Tabs.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Tabs.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Tabs.ImageList = Me.TabsImageList
		Me.Tabs.Location = New System.Drawing.Point(130, 0)
		Me.Tabs.Margin = New System.Windows.Forms.Padding(2)
		Me.Tabs.Name = "Tabs"
		Me.Tabs.SelectedIndex = 0
		Me.Tabs.Size = New System.Drawing.Size(425, 410)
		Me.Tabs.TabIndex = 0
		'
		'TermTabPage
		'
		Me.TermTabPage.Controls.Add(Me.MainTableLayoutPanel)
		Me.TermTabPage.ImageKey = "Device"
		Me.TermTabPage.Location = New System.Drawing.Point(4, 31)
		Me.TermTabPage.Margin = New System.Windows.Forms.Padding(2)
		Me.TermTabPage.Name = "TermTabPage"
		Me.TermTabPage.Padding = New System.Windows.Forms.Padding(2)
		Me.TermTabPage.Size = New System.Drawing.Size(417, 375)
		Me.TermTabPage.TabIndex = 0
		Me.TermTabPage.Text = "Terminale"
		Me.TermTabPage.ToolTipText = "Imposta i parametri da utilizzare per i terminali"
		Me.TermTabPage.UseVisualStyleBackColor = True
		'
		'MainTableLayoutPanel
		'
		Me.MainTableLayoutPanel.ColumnCount = 3
		Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
		Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
		Me.MainTableLayoutPanel.Controls.Add(Me.Label2, 0, 0)
		Me.MainTableLayoutPanel.Controls.Add(Me.GroupComboBox, 1, 7)
		Me.MainTableLayoutPanel.Controls.Add(Me.GroupLabel, 0, 7)
		Me.MainTableLayoutPanel.Controls.Add(Me.FingerprintsLabel, 0, 9)
		Me.MainTableLayoutPanel.Controls.Add(Me.CodeTextBox, 1, 0)
		Me.MainTableLayoutPanel.Controls.Add(Me.Label1, 0, 1)
		Me.MainTableLayoutPanel.Controls.Add(Me.ExportCodeTextBox, 1, 6)
		Me.MainTableLayoutPanel.Controls.Add(Me.ReceiveFromDeviceButton, 2, 3)
		Me.MainTableLayoutPanel.Controls.Add(Me.ExportCodeLabel, 0, 6)
		Me.MainTableLayoutPanel.Controls.Add(Me.NameTextBox, 1, 1)
		Me.MainTableLayoutPanel.Controls.Add(Me.Label3, 0, 2)
		Me.MainTableLayoutPanel.Controls.Add(Me.SurnameTextBox, 1, 2)
		Me.MainTableLayoutPanel.Controls.Add(Me.Label4, 0, 3)
		Me.MainTableLayoutPanel.Controls.Add(Me.RFIDTextBox, 1, 3)
		Me.MainTableLayoutPanel.Controls.Add(Me.TypeComboBox, 1, 5)
		Me.MainTableLayoutPanel.Controls.Add(Me.Label6, 0, 5)
		Me.MainTableLayoutPanel.Controls.Add(Me.Label5, 0, 4)
		Me.MainTableLayoutPanel.Controls.Add(Me.PasswordTextBox, 1, 4)
		Me.MainTableLayoutPanel.Controls.Add(Me.ActiveCheckBox, 1, 8)
		Me.MainTableLayoutPanel.Controls.Add(Me.TableLayoutPanel2, 0, 10)
		Me.MainTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
		Me.MainTableLayoutPanel.Location = New System.Drawing.Point(2, 2)
		Me.MainTableLayoutPanel.Margin = New System.Windows.Forms.Padding(2)
		Me.MainTableLayoutPanel.Name = "MainTableLayoutPanel"
		Me.MainTableLayoutPanel.Padding = New System.Windows.Forms.Padding(0, 0, 0, 6)
		Me.MainTableLayoutPanel.RowCount = 11
		Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
		Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
		Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
		Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
		Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
		Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
		Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
		Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
		Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
		Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
		Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
		Me.MainTableLayoutPanel.Size = New System.Drawing.Size(413, 371)
		Me.MainTableLayoutPanel.TabIndex = 19
		'
		'GroupLabel
		'
		Me.GroupLabel.AutoSize = True
		Me.GroupLabel.Dock = System.Windows.Forms.DockStyle.Fill
		Me.GroupLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GroupLabel.Location = New System.Drawing.Point(2, 217)
		Me.GroupLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.GroupLabel.Name = "GroupLabel"
		Me.GroupLabel.Size = New System.Drawing.Size(82, 31)
		Me.GroupLabel.TabIndex = 15
		Me.GroupLabel.Text = "Gruppo:"
		'
		'TableLayoutPanel2
		'
		Me.TableLayoutPanel2.ColumnCount = 2
		Me.MainTableLayoutPanel.SetColumnSpan(Me.TableLayoutPanel2, 3)
		Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel2.Controls.Add(Me.FingerprintEnrollButton, 0, 0)
		Me.TableLayoutPanel2.Controls.Add(Me.DeleteFingerprintsButton, 1, 0)
		Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel2.Location = New System.Drawing.Point(2, 312)
		Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(2)
		Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
		Me.TableLayoutPanel2.RowCount = 1
		Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 51.0!))
		Me.TableLayoutPanel2.Size = New System.Drawing.Size(409, 51)
		Me.TableLayoutPanel2.TabIndex = 19
		'
		'SmartphoneTabPage
		'
		Me.SmartphoneTabPage.BackColor = System.Drawing.Color.Transparent
		Me.SmartphoneTabPage.Controls.Add(Me.WebUsernameTextBox)
		Me.SmartphoneTabPage.Controls.Add(Me.WebUsernameLabel)
		Me.SmartphoneTabPage.Controls.Add(Me.WebStatusGroupBox)
		Me.SmartphoneTabPage.Controls.Add(Me.WebPermissionsCheckedListBox)
		Me.SmartphoneTabPage.Controls.Add(Me.WebPermissionsLabel)
		Me.SmartphoneTabPage.Controls.Add(Me.WebPasswordResetButton)
		Me.SmartphoneTabPage.Controls.Add(Me.WebPasswordTextBox)
		Me.SmartphoneTabPage.Controls.Add(Me.WebPasswordLabel)
		Me.SmartphoneTabPage.ForeColor = System.Drawing.SystemColors.ControlText
		Me.SmartphoneTabPage.ImageKey = "Smartphone"
		Me.SmartphoneTabPage.Location = New System.Drawing.Point(4, 31)
		Me.SmartphoneTabPage.Margin = New System.Windows.Forms.Padding(2)
		Me.SmartphoneTabPage.Name = "SmartphoneTabPage"
		Me.SmartphoneTabPage.Padding = New System.Windows.Forms.Padding(2)
		Me.SmartphoneTabPage.Size = New System.Drawing.Size(417, 375)
		Me.SmartphoneTabPage.TabIndex = 1
		Me.SmartphoneTabPage.Text = "Web / smartphone"
		Me.SmartphoneTabPage.ToolTipText = "Imposta i parametri per l'accesso web tramite PELLERIA-Server"
		'
		'WebUsernameLabel
		'
		Me.WebUsernameLabel.AutoSize = True
		Me.WebUsernameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.WebUsernameLabel.Location = New System.Drawing.Point(4, 9)
		Me.WebUsernameLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.WebUsernameLabel.Name = "WebUsernameLabel"
		Me.WebUsernameLabel.Size = New System.Drawing.Size(105, 20)
		Me.WebUsernameLabel.TabIndex = 6
		Me.WebUsernameLabel.Text = "Nome utente:"
		'
		'WebStatusGroupBox
		'
		Me.WebStatusGroupBox.Controls.Add(Me.LastAccessLabel)
		Me.WebStatusGroupBox.Controls.Add(Me.LastAccessTitleLabel)
		Me.WebStatusGroupBox.Controls.Add(Me.WebStatusLabel)
		Me.WebStatusGroupBox.Controls.Add(Me.WebStatusTitleLabel)
		Me.WebStatusGroupBox.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.WebStatusGroupBox.Location = New System.Drawing.Point(2, 282)
		Me.WebStatusGroupBox.Margin = New System.Windows.Forms.Padding(2)
		Me.WebStatusGroupBox.Name = "WebStatusGroupBox"
		Me.WebStatusGroupBox.Padding = New System.Windows.Forms.Padding(2)
		Me.WebStatusGroupBox.Size = New System.Drawing.Size(413, 91)
		Me.WebStatusGroupBox.TabIndex = 5
		Me.WebStatusGroupBox.TabStop = False
		Me.WebStatusGroupBox.Text = "Accesso"
		'
		'LastAccessTitleLabel
		'
		Me.LastAccessTitleLabel.AutoSize = True
		Me.LastAccessTitleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LastAccessTitleLabel.Location = New System.Drawing.Point(4, 55)
		Me.LastAccessTitleLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.LastAccessTitleLabel.Name = "LastAccessTitleLabel"
		Me.LastAccessTitleLabel.Size = New System.Drawing.Size(58, 20)
		Me.LastAccessTitleLabel.TabIndex = 2
		Me.LastAccessTitleLabel.Text = "Ultimo:"
		'
		'WebStatusTitleLabel
		'
		Me.WebStatusTitleLabel.AutoSize = True
		Me.WebStatusTitleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.WebStatusTitleLabel.Location = New System.Drawing.Point(4, 20)
		Me.WebStatusTitleLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.WebStatusTitleLabel.Name = "WebStatusTitleLabel"
		Me.WebStatusTitleLabel.Size = New System.Drawing.Size(52, 20)
		Me.WebStatusTitleLabel.TabIndex = 0
		Me.WebStatusTitleLabel.Text = "Stato:"
		'
		'WebPermissionsLabel
		'
		Me.WebPermissionsLabel.AutoSize = True
		Me.WebPermissionsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.WebPermissionsLabel.Location = New System.Drawing.Point(4, 99)
		Me.WebPermissionsLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.WebPermissionsLabel.Name = "WebPermissionsLabel"
		Me.WebPermissionsLabel.Size = New System.Drawing.Size(78, 20)
		Me.WebPermissionsLabel.TabIndex = 3
		Me.WebPermissionsLabel.Text = "Permessi:"
		'
		'WebPasswordLabel
		'
		Me.WebPasswordLabel.AutoSize = True
		Me.WebPasswordLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.WebPasswordLabel.Location = New System.Drawing.Point(4, 39)
		Me.WebPasswordLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.WebPasswordLabel.Name = "WebPasswordLabel"
		Me.WebPasswordLabel.Size = New System.Drawing.Size(82, 20)
		Me.WebPasswordLabel.TabIndex = 0
		Me.WebPasswordLabel.Text = "Password:"
		'
		'TabsImageList
		'
		Me.TabsImageList.ImageStream = CType(resources.GetObject("TabsImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.TabsImageList.TransparentColor = System.Drawing.Color.Transparent
		Me.TabsImageList.Images.SetKeyName(0, "Device")
		Me.TabsImageList.Images.SetKeyName(1, "Smartphone")
		Me.TabsImageList.Images.SetKeyName(2, "SmartphoneCancel")
		'
		'UserDialog
		'
		Me.AcceptButton = Me.OKBtn
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.CancelBtn
		Me.ClientSize = New System.Drawing.Size(555, 470)
		Me.Controls.Add(Me.Tabs)
		Me.Controls.Add(Me.UserPictureBox)
		Me.Controls.Add(Me.BottomPanel)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(433, 509)
		Me.Name = "UserDialog"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Utente"
		Me.BottomPanel.ResumeLayout(False)
		CType(Me.UserPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.WarningProvider, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Tabs.ResumeLayout(False)
		Me.TermTabPage.ResumeLayout(False)
		Me.MainTableLayoutPanel.ResumeLayout(False)
		Me.MainTableLayoutPanel.PerformLayout()
		Me.TableLayoutPanel2.ResumeLayout(False)
		Me.SmartphoneTabPage.ResumeLayout(False)
		Me.SmartphoneTabPage.PerformLayout()
		Me.WebStatusGroupBox.ResumeLayout(False)
		Me.WebStatusGroupBox.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents OKBtn As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents UserPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CodeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SurnameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents RFIDTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents WarningProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents ActiveCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DeleteFingerprintsButton As System.Windows.Forms.Button
    Friend WithEvents FingerprintEnrollButton As System.Windows.Forms.Button
    Friend WithEvents FingerprintsLabel As System.Windows.Forms.Label
    Friend WithEvents ExportCodeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExportCodeLabel As System.Windows.Forms.Label
    Friend WithEvents FieldsToolTips As System.Windows.Forms.ToolTip
    Friend WithEvents ReceiveFromDeviceButton As System.Windows.Forms.Button
    Friend WithEvents Tabs As System.Windows.Forms.TabControl
    Friend WithEvents TermTabPage As System.Windows.Forms.TabPage
    Friend WithEvents SmartphoneTabPage As System.Windows.Forms.TabPage
    Friend WithEvents TabsImageList As System.Windows.Forms.ImageList
    Friend WithEvents WebStatusGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents LastAccessLabel As System.Windows.Forms.Label
    Friend WithEvents LastAccessTitleLabel As System.Windows.Forms.Label
    Friend WithEvents WebStatusLabel As System.Windows.Forms.Label
    Friend WithEvents WebStatusTitleLabel As System.Windows.Forms.Label
    Friend WithEvents WebPermissionsCheckedListBox As System.Windows.Forms.CheckedListBox
    Friend WithEvents WebPermissionsLabel As System.Windows.Forms.Label
    Friend WithEvents WebPasswordResetButton As System.Windows.Forms.Button
    Friend WithEvents WebPasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents WebPasswordLabel As System.Windows.Forms.Label
    Friend WithEvents WebUsernameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents WebUsernameLabel As System.Windows.Forms.Label
	Friend WithEvents GroupLabel As System.Windows.Forms.Label
	Friend WithEvents GroupComboBox As System.Windows.Forms.ComboBox
	Friend WithEvents MainTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
End Class
