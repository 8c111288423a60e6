Namespace WinForms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SQLConnector
    Inherits ZENMEFEN.Data.WinForms.ConnectorControlBase

    'Control esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Tabs = New System.Windows.Forms.TabControl()
        Me.tpConn = New System.Windows.Forms.TabPage()
        Me.DiscoveringLabel = New System.Windows.Forms.Label()
        Me.ServerSearchButton = New System.Windows.Forms.Button()
        Me.cmbDefaultDatabase = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.chkStorePassword = New System.Windows.Forms.CheckBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtUsername = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbAuthentication = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbServerName = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tpProperties = New System.Windows.Forms.TabPage()
        Me.ToDoLabel = New System.Windows.Forms.Label()
        Me.SQLDiscoverWorker = New System.ComponentModel.BackgroundWorker()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Tabs.SuspendLayout()
        Me.tpConn.SuspendLayout()
        Me.tpProperties.SuspendLayout()
        Me.SuspendLayout()
        '
        'Tabs
        '
        Me.Tabs.Controls.Add(Me.tpConn)
        Me.Tabs.Controls.Add(Me.tpProperties)
        Me.Tabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tabs.Location = New System.Drawing.Point(0, 0)
        Me.Tabs.Name = "Tabs"
        Me.Tabs.SelectedIndex = 0
        Me.Tabs.Size = New System.Drawing.Size(442, 234)
        Me.Tabs.TabIndex = 0
        '
        'tpConn
        '
        Me.tpConn.Controls.Add(Me.DiscoveringLabel)
        Me.tpConn.Controls.Add(Me.ServerSearchButton)
        Me.tpConn.Controls.Add(Me.cmbDefaultDatabase)
        Me.tpConn.Controls.Add(Me.Label5)
        Me.tpConn.Controls.Add(Me.chkStorePassword)
        Me.tpConn.Controls.Add(Me.txtPassword)
        Me.tpConn.Controls.Add(Me.Label4)
        Me.tpConn.Controls.Add(Me.txtUsername)
        Me.tpConn.Controls.Add(Me.Label3)
        Me.tpConn.Controls.Add(Me.cmbAuthentication)
        Me.tpConn.Controls.Add(Me.Label2)
        Me.tpConn.Controls.Add(Me.cmbServerName)
        Me.tpConn.Controls.Add(Me.Label1)
        Me.tpConn.Location = New System.Drawing.Point(4, 22)
        Me.tpConn.Name = "tpConn"
        Me.tpConn.Padding = New System.Windows.Forms.Padding(3)
        Me.tpConn.Size = New System.Drawing.Size(434, 208)
        Me.tpConn.TabIndex = 0
        Me.tpConn.Text = "Connessione"
        Me.tpConn.UseVisualStyleBackColor = True
        '
        'DiscoveringLabel
        '
        Me.DiscoveringLabel.AutoSize = True
        Me.DiscoveringLabel.BackColor = System.Drawing.SystemColors.Info
        Me.DiscoveringLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DiscoveringLabel.ForeColor = System.Drawing.SystemColors.InfoText
        Me.DiscoveringLabel.Location = New System.Drawing.Point(145, 46)
        Me.DiscoveringLabel.Name = "DiscoveringLabel"
        Me.DiscoveringLabel.Size = New System.Drawing.Size(168, 13)
        Me.DiscoveringLabel.TabIndex = 12
        Me.DiscoveringLabel.Text = "Rilevamento server in rete..."
        Me.DiscoveringLabel.Visible = False
        '
        'ServerSearchButton
        '
        Me.ServerSearchButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ServerSearchButton.Image = Global.ZENMEFEN.Data.My.Resources.Resources.Find16
        Me.ServerSearchButton.Location = New System.Drawing.Point(402, 19)
        Me.ServerSearchButton.Name = "ServerSearchButton"
        Me.ServerSearchButton.Size = New System.Drawing.Size(26, 26)
        Me.ServerSearchButton.TabIndex = 1
        Me.ServerSearchButton.UseVisualStyleBackColor = True
        '
        'cmbDefaultDatabase
        '
        Me.cmbDefaultDatabase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDefaultDatabase.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbDefaultDatabase.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbDefaultDatabase.FormattingEnabled = True
        Me.cmbDefaultDatabase.Location = New System.Drawing.Point(148, 164)
        Me.cmbDefaultDatabase.Name = "cmbDefaultDatabase"
        Me.cmbDefaultDatabase.Size = New System.Drawing.Size(280, 21)
        Me.cmbDefaultDatabase.Sorted = True
        Me.cmbDefaultDatabase.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 167)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(102, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Database di default:"
        '
        'chkStorePassword
        '
        Me.chkStorePassword.AutoSize = True
        Me.chkStorePassword.Location = New System.Drawing.Point(169, 141)
        Me.chkStorePassword.Name = "chkStorePassword"
        Me.chkStorePassword.Size = New System.Drawing.Size(124, 17)
        Me.chkStorePassword.TabIndex = 5
        Me.chkStorePassword.Text = "Memorizza password"
        Me.chkStorePassword.UseVisualStyleBackColor = True
        '
        'txtPassword
        '
        Me.txtPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPassword.Location = New System.Drawing.Point(169, 115)
        Me.txtPassword.MaxLength = 256
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(259, 20)
        Me.txtPassword.TabIndex = 4
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(29, 118)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Password:"
        '
        'txtUsername
        '
        Me.txtUsername.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUsername.Location = New System.Drawing.Point(169, 89)
        Me.txtUsername.MaxLength = 256
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.Size = New System.Drawing.Size(259, 20)
        Me.txtUsername.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(29, 89)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(134, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Nome account di accesso:"
        '
        'cmbAuthentication
        '
        Me.cmbAuthentication.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbAuthentication.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAuthentication.FormattingEnabled = True
        Me.cmbAuthentication.Items.AddRange(New Object() {"Autenticazione di Windows", "Autenticazione di SQL Server"})
        Me.cmbAuthentication.Location = New System.Drawing.Point(148, 62)
        Me.cmbAuthentication.Name = "cmbAuthentication"
        Me.cmbAuthentication.Size = New System.Drawing.Size(280, 21)
        Me.cmbAuthentication.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 65)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Autenticazione:"
        '
        'cmbServerName
        '
        Me.cmbServerName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbServerName.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbServerName.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbServerName.FormattingEnabled = True
        Me.cmbServerName.Location = New System.Drawing.Point(148, 22)
        Me.cmbServerName.Name = "cmbServerName"
        Me.cmbServerName.Size = New System.Drawing.Size(248, 21)
        Me.cmbServerName.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Nome server:"
        '
        'tpProperties
        '
        Me.tpProperties.Controls.Add(Me.ToDoLabel)
        Me.tpProperties.Location = New System.Drawing.Point(4, 22)
        Me.tpProperties.Name = "tpProperties"
        Me.tpProperties.Padding = New System.Windows.Forms.Padding(3)
        Me.tpProperties.Size = New System.Drawing.Size(434, 208)
        Me.tpProperties.TabIndex = 1
        Me.tpProperties.Text = "Proprietà"
        Me.tpProperties.UseVisualStyleBackColor = True
        '
        'ToDoLabel
        '
        Me.ToDoLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ToDoLabel.AutoSize = True
        Me.ToDoLabel.Location = New System.Drawing.Point(154, 70)
        Me.ToDoLabel.Name = "ToDoLabel"
        Me.ToDoLabel.Size = New System.Drawing.Size(128, 13)
        Me.ToDoLabel.TabIndex = 0
        Me.ToDoLabel.Text = "Non ancora implementate"
        '
        'SQLDiscoverWorker
        '
        '
        'Button1
        '
        Me.Button1.Image = Global.ZENMEFEN.Data.My.Resources.Resources.Find16
        Me.Button1.Location = New System.Drawing.Point(402, 19)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(26, 26)
        Me.Button1.TabIndex = 11
        Me.Button1.UseVisualStyleBackColor = True
        '
        'SQLConnector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Tabs)
        Me.Name = "SQLConnector"
        Me.RegistryPath = "SOFTWARE\devenv\Default"
        Me.Tabs.ResumeLayout(False)
        Me.tpConn.ResumeLayout(False)
        Me.tpConn.PerformLayout()
        Me.tpProperties.ResumeLayout(False)
        Me.tpProperties.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Tabs As System.Windows.Forms.TabControl
    Friend WithEvents tpConn As System.Windows.Forms.TabPage
    Friend WithEvents cmbAuthentication As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbServerName As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tpProperties As System.Windows.Forms.TabPage
    Friend WithEvents chkStorePassword As System.Windows.Forms.CheckBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ToDoLabel As System.Windows.Forms.Label
    Friend WithEvents cmbDefaultDatabase As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents SQLDiscoverWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents ServerSearchButton As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents DiscoveringLabel As System.Windows.Forms.Label

End Class
End Namespace
