Namespace WinForms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ODBCConnector
    Inherits ConnectorControlBase

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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
        Me.FileBrowserDialog = New System.Windows.Forms.OpenFileDialog
        Me.ProviderGroupBox = New System.Windows.Forms.GroupBox
        Me.DriverListBox = New System.Windows.Forms.ListBox
        Me.FilePanel = New System.Windows.Forms.Panel
        Me.FileBrowseButton = New System.Windows.Forms.Button
        Me.FileTextBox = New System.Windows.Forms.TextBox
        Me.FileLabel = New System.Windows.Forms.Label
        Me.FolderPanel = New System.Windows.Forms.Panel
        Me.FolderBrowseButton = New System.Windows.Forms.Button
        Me.FolderTextBox = New System.Windows.Forms.TextBox
        Me.FolderLabel = New System.Windows.Forms.Label
        Me.RawPanel = New System.Windows.Forms.Panel
        Me.RawTextBox = New System.Windows.Forms.TextBox
        Me.RawLabel = New System.Windows.Forms.Label
        Me.BottomPanel = New System.Windows.Forms.Panel
        Me.CustomParamsTextBox = New System.Windows.Forms.TextBox
        Me.CustomParamsLabel = New System.Windows.Forms.Label
        Me.UsernameAndPasswordCheckBox = New System.Windows.Forms.CheckBox
        Me.PasswordTextBox = New System.Windows.Forms.TextBox
        Me.PasswordLabel = New System.Windows.Forms.Label
        Me.UsernameTextBox = New System.Windows.Forms.TextBox
        Me.UsernameLabel = New System.Windows.Forms.Label
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.Tabs = New System.Windows.Forms.TabControl
        Me.ManualTabPage = New System.Windows.Forms.TabPage
        Me.DSNTabPage = New System.Windows.Forms.TabPage
        Me.DSNListBox = New System.Windows.Forms.ListBox
        Me.ProviderGroupBox.SuspendLayout()
        Me.FilePanel.SuspendLayout()
        Me.FolderPanel.SuspendLayout()
        Me.RawPanel.SuspendLayout()
        Me.BottomPanel.SuspendLayout()
        Me.Tabs.SuspendLayout()
        Me.ManualTabPage.SuspendLayout()
        Me.DSNTabPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'FileBrowserDialog
        '
        Me.FileBrowserDialog.Title = "Selezione file del database..."
        '
        'ProviderGroupBox
        '
        Me.ProviderGroupBox.Controls.Add(Me.DriverListBox)
        Me.ProviderGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProviderGroupBox.Location = New System.Drawing.Point(3, 3)
        Me.ProviderGroupBox.Name = "ProviderGroupBox"
        Me.ProviderGroupBox.Size = New System.Drawing.Size(476, 121)
        Me.ProviderGroupBox.TabIndex = 0
        Me.ProviderGroupBox.TabStop = False
        Me.ProviderGroupBox.Text = "Driver ODBC"
        '
        'DriverListBox
        '
        Me.DriverListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DriverListBox.FormattingEnabled = True
        Me.DriverListBox.Location = New System.Drawing.Point(6, 19)
        Me.DriverListBox.Name = "DriverListBox"
        Me.DriverListBox.Size = New System.Drawing.Size(464, 95)
        Me.DriverListBox.TabIndex = 0
        '
        'FilePanel
        '
        Me.FilePanel.Controls.Add(Me.FileBrowseButton)
        Me.FilePanel.Controls.Add(Me.FileTextBox)
        Me.FilePanel.Controls.Add(Me.FileLabel)
        Me.FilePanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FilePanel.Location = New System.Drawing.Point(3, 124)
        Me.FilePanel.Name = "FilePanel"
        Me.FilePanel.Size = New System.Drawing.Size(476, 40)
        Me.FilePanel.TabIndex = 1
        Me.FilePanel.Visible = False
        '
        'FileBrowseButton
        '
        Me.FileBrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FileBrowseButton.Image = My.Resources.Resources.Open16
        Me.FileBrowseButton.Location = New System.Drawing.Point(447, 9)
        Me.FileBrowseButton.Name = "FileBrowseButton"
        Me.FileBrowseButton.Size = New System.Drawing.Size(23, 23)
        Me.FileBrowseButton.TabIndex = 2
        Me.FileBrowseButton.UseVisualStyleBackColor = True
        '
        'FileTextBox
        '
        Me.FileTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FileTextBox.Location = New System.Drawing.Point(45, 11)
        Me.FileTextBox.Name = "FileTextBox"
        Me.FileTextBox.Size = New System.Drawing.Size(396, 20)
        Me.FileTextBox.TabIndex = 1
        '
        'FileLabel
        '
        Me.FileLabel.AutoSize = True
        Me.FileLabel.Location = New System.Drawing.Point(13, 14)
        Me.FileLabel.Name = "FileLabel"
        Me.FileLabel.Size = New System.Drawing.Size(26, 13)
        Me.FileLabel.TabIndex = 0
        Me.FileLabel.Text = "File:"
        '
        'FolderPanel
        '
        Me.FolderPanel.Controls.Add(Me.FolderBrowseButton)
        Me.FolderPanel.Controls.Add(Me.FolderTextBox)
        Me.FolderPanel.Controls.Add(Me.FolderLabel)
        Me.FolderPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FolderPanel.Location = New System.Drawing.Point(3, 204)
        Me.FolderPanel.Name = "FolderPanel"
        Me.FolderPanel.Size = New System.Drawing.Size(476, 40)
        Me.FolderPanel.TabIndex = 2
        Me.FolderPanel.Visible = False
        '
        'FolderBrowseButton
        '
        Me.FolderBrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolderBrowseButton.Image = My.Resources.Resources.Open16
        Me.FolderBrowseButton.Location = New System.Drawing.Point(447, 9)
        Me.FolderBrowseButton.Name = "FolderBrowseButton"
        Me.FolderBrowseButton.Size = New System.Drawing.Size(23, 23)
        Me.FolderBrowseButton.TabIndex = 5
        Me.FolderBrowseButton.UseVisualStyleBackColor = True
        '
        'FolderTextBox
        '
        Me.FolderTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolderTextBox.Location = New System.Drawing.Point(64, 11)
        Me.FolderTextBox.Name = "FolderTextBox"
        Me.FolderTextBox.Size = New System.Drawing.Size(377, 20)
        Me.FolderTextBox.TabIndex = 4
        '
        'FolderLabel
        '
        Me.FolderLabel.AutoSize = True
        Me.FolderLabel.Location = New System.Drawing.Point(13, 14)
        Me.FolderLabel.Name = "FolderLabel"
        Me.FolderLabel.Size = New System.Drawing.Size(45, 13)
        Me.FolderLabel.TabIndex = 3
        Me.FolderLabel.Text = "Cartella:"
        '
        'RawPanel
        '
        Me.RawPanel.Controls.Add(Me.RawTextBox)
        Me.RawPanel.Controls.Add(Me.RawLabel)
        Me.RawPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.RawPanel.Location = New System.Drawing.Point(3, 164)
        Me.RawPanel.Name = "RawPanel"
        Me.RawPanel.Size = New System.Drawing.Size(476, 40)
        Me.RawPanel.TabIndex = 2
        Me.RawPanel.Visible = False
        '
        'RawTextBox
        '
        Me.RawTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RawTextBox.Location = New System.Drawing.Point(103, 11)
        Me.RawTextBox.Name = "RawTextBox"
        Me.RawTextBox.Size = New System.Drawing.Size(367, 20)
        Me.RawTextBox.TabIndex = 6
        '
        'RawLabel
        '
        Me.RawLabel.AutoSize = True
        Me.RawLabel.Location = New System.Drawing.Point(13, 14)
        Me.RawLabel.Name = "RawLabel"
        Me.RawLabel.Size = New System.Drawing.Size(84, 13)
        Me.RawLabel.TabIndex = 5
        Me.RawLabel.Text = "Stringa provider:"
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.CustomParamsTextBox)
        Me.BottomPanel.Controls.Add(Me.CustomParamsLabel)
        Me.BottomPanel.Controls.Add(Me.UsernameAndPasswordCheckBox)
        Me.BottomPanel.Controls.Add(Me.PasswordTextBox)
        Me.BottomPanel.Controls.Add(Me.PasswordLabel)
        Me.BottomPanel.Controls.Add(Me.UsernameTextBox)
        Me.BottomPanel.Controls.Add(Me.UsernameLabel)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(0, 273)
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.Size = New System.Drawing.Size(490, 107)
        Me.BottomPanel.TabIndex = 3
        '
        'CustomParamsTextBox
        '
        Me.CustomParamsTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CustomParamsTextBox.Location = New System.Drawing.Point(112, 79)
        Me.CustomParamsTextBox.Name = "CustomParamsTextBox"
        Me.CustomParamsTextBox.Size = New System.Drawing.Size(365, 20)
        Me.CustomParamsTextBox.TabIndex = 6
        Me.CustomParamsTextBox.UseSystemPasswordChar = False
        '
        'CustomParamsLabel
        '
        Me.CustomParamsLabel.AutoSize = True
        Me.CustomParamsLabel.Location = New System.Drawing.Point(4, 82)
        Me.CustomParamsLabel.Name = "CustomParamsLabel"
        Me.CustomParamsLabel.Size = New System.Drawing.Size(102, 13)
        Me.CustomParamsLabel.TabIndex = 5
        Me.CustomParamsLabel.Text = "Parametri aggiuntivi:"
        '
        'UsernameAndPasswordCheckBox
        '
        Me.UsernameAndPasswordCheckBox.AutoSize = True
        Me.UsernameAndPasswordCheckBox.Location = New System.Drawing.Point(7, 6)
        Me.UsernameAndPasswordCheckBox.Name = "UsernameAndPasswordCheckBox"
        Me.UsernameAndPasswordCheckBox.Size = New System.Drawing.Size(189, 17)
        Me.UsernameAndPasswordCheckBox.TabIndex = 4
        Me.UsernameAndPasswordCheckBox.Text = "Specifica nome utente e password"
        Me.UsernameAndPasswordCheckBox.UseVisualStyleBackColor = True
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PasswordTextBox.Enabled = False
        Me.PasswordTextBox.Location = New System.Drawing.Point(128, 53)
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.Size = New System.Drawing.Size(349, 20)
        Me.PasswordTextBox.TabIndex = 3
        Me.PasswordTextBox.UseSystemPasswordChar = True
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(20, 56)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(56, 13)
        Me.PasswordLabel.TabIndex = 2
        Me.PasswordLabel.Text = "Password:"
        '
        'UsernameTextBox
        '
        Me.UsernameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UsernameTextBox.Enabled = False
        Me.UsernameTextBox.Location = New System.Drawing.Point(128, 27)
        Me.UsernameTextBox.Name = "UsernameTextBox"
        Me.UsernameTextBox.Size = New System.Drawing.Size(349, 20)
        Me.UsernameTextBox.TabIndex = 1
        '
        'UsernameLabel
        '
        Me.UsernameLabel.AutoSize = True
        Me.UsernameLabel.Location = New System.Drawing.Point(20, 30)
        Me.UsernameLabel.Name = "UsernameLabel"
        Me.UsernameLabel.Size = New System.Drawing.Size(58, 13)
        Me.UsernameLabel.TabIndex = 0
        Me.UsernameLabel.Text = "Username:"
        '
        'FolderBrowserDialog
        '
        Me.FolderBrowserDialog.Description = "Seleziona cartella database..."
        '
        'Tabs
        '
        Me.Tabs.Controls.Add(Me.ManualTabPage)
        Me.Tabs.Controls.Add(Me.DSNTabPage)
        Me.Tabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tabs.Location = New System.Drawing.Point(0, 0)
        Me.Tabs.Name = "Tabs"
        Me.Tabs.SelectedIndex = 0
        Me.Tabs.Size = New System.Drawing.Size(490, 273)
        Me.Tabs.TabIndex = 1
        '
        'ManualTabPage
        '
        Me.ManualTabPage.Controls.Add(Me.ProviderGroupBox)
        Me.ManualTabPage.Controls.Add(Me.FilePanel)
        Me.ManualTabPage.Controls.Add(Me.RawPanel)
        Me.ManualTabPage.Controls.Add(Me.FolderPanel)
        Me.ManualTabPage.Location = New System.Drawing.Point(4, 22)
        Me.ManualTabPage.Name = "ManualTabPage"
        Me.ManualTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.ManualTabPage.Size = New System.Drawing.Size(482, 247)
        Me.ManualTabPage.TabIndex = 0
        Me.ManualTabPage.Text = "Connessione manuale"
        Me.ManualTabPage.UseVisualStyleBackColor = True
        '
        'DSNTabPage
        '
        Me.DSNTabPage.Controls.Add(Me.DSNListBox)
        Me.DSNTabPage.Location = New System.Drawing.Point(4, 22)
        Me.DSNTabPage.Name = "DSNTabPage"
        Me.DSNTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.DSNTabPage.Size = New System.Drawing.Size(482, 247)
        Me.DSNTabPage.TabIndex = 1
        Me.DSNTabPage.Text = "DSN"
        Me.DSNTabPage.UseVisualStyleBackColor = True
        '
        'DSNListBox
        '
        Me.DSNListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DSNListBox.FormattingEnabled = True
        Me.DSNListBox.Location = New System.Drawing.Point(3, 3)
        Me.DSNListBox.Name = "DSNListBox"
        Me.DSNListBox.Size = New System.Drawing.Size(476, 238)
        Me.DSNListBox.TabIndex = 0
        '
        'ODBCConnector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Tabs)
        Me.Controls.Add(Me.BottomPanel)
        Me.Name = "ODBCConnector"
        Me.RegistryPath = "SOFTWARE\devenv\Default"
        Me.Size = New System.Drawing.Size(490, 380)
        Me.ProviderGroupBox.ResumeLayout(False)
        Me.FilePanel.ResumeLayout(False)
        Me.FilePanel.PerformLayout()
        Me.FolderPanel.ResumeLayout(False)
        Me.FolderPanel.PerformLayout()
        Me.RawPanel.ResumeLayout(False)
        Me.RawPanel.PerformLayout()
        Me.BottomPanel.ResumeLayout(False)
        Me.BottomPanel.PerformLayout()
        Me.Tabs.ResumeLayout(False)
        Me.ManualTabPage.ResumeLayout(False)
        Me.DSNTabPage.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FileBrowserDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ProviderGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents DriverListBox As System.Windows.Forms.ListBox
    Friend WithEvents FilePanel As Panel
    Friend WithEvents FolderPanel As Panel
    Friend WithEvents RawPanel As Panel
    Friend WithEvents BottomPanel As Panel
    Friend WithEvents PasswordTextBox As TextBox
    Friend WithEvents PasswordLabel As Label
    Friend WithEvents UsernameTextBox As TextBox
    Friend WithEvents UsernameLabel As Label
    Friend WithEvents FileBrowseButton As Button
    Friend WithEvents FileTextBox As TextBox
    Friend WithEvents FileLabel As Label
    Friend WithEvents FolderBrowseButton As Button
    Friend WithEvents FolderTextBox As TextBox
    Friend WithEvents FolderLabel As Label
    Friend WithEvents RawTextBox As TextBox
    Friend WithEvents RawLabel As Label
    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Tabs As System.Windows.Forms.TabControl
    Friend WithEvents ManualTabPage As System.Windows.Forms.TabPage
    Friend WithEvents DSNTabPage As System.Windows.Forms.TabPage
    Friend WithEvents DSNListBox As System.Windows.Forms.ListBox
    Friend WithEvents UsernameAndPasswordCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CustomParamsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CustomParamsLabel As System.Windows.Forms.Label

End Class
End Namespace
