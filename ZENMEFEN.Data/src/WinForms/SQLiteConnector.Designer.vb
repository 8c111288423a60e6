Namespace WinForms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SQLiteConnector
    Inherits ConnectorControlBase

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PasswordTextBox = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkStorePassword = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FilenameTextBox = New System.Windows.Forms.TextBox()
        Me.FileBrowseButton = New System.Windows.Forms.Button()
        Me.OpenDBDialog = New System.Windows.Forms.OpenFileDialog()
        Me.CryptedDBCheckBox = New System.Windows.Forms.CheckBox()
        Me.ReadOnlyCheckBox = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PasswordTextBox.Enabled = False
        Me.PasswordTextBox.Location = New System.Drawing.Point(77, 83)
        Me.PasswordTextBox.MaxLength = 256
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.Size = New System.Drawing.Size(293, 20)
        Me.PasswordTextBox.TabIndex = 4
        Me.PasswordTextBox.UseSystemPasswordChar = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 86)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 13)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Password:"
        '
        'chkStorePassword
        '
        Me.chkStorePassword.AutoSize = True
        Me.chkStorePassword.Enabled = False
        Me.chkStorePassword.Location = New System.Drawing.Point(77, 109)
        Me.chkStorePassword.Name = "chkStorePassword"
        Me.chkStorePassword.Size = New System.Drawing.Size(124, 17)
        Me.chkStorePassword.TabIndex = 5
        Me.chkStorePassword.Text = "Memorizza password"
        Me.chkStorePassword.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(26, 13)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "File:"
        '
        'FilenameTextBox
        '
        Me.FilenameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilenameTextBox.Location = New System.Drawing.Point(77, 11)
        Me.FilenameTextBox.MaxLength = 256
        Me.FilenameTextBox.Name = "FilenameTextBox"
        Me.FilenameTextBox.ReadOnly = True
        Me.FilenameTextBox.Size = New System.Drawing.Size(293, 20)
        Me.FilenameTextBox.TabIndex = 0
        '
        'FileBrowseButton
        '
        Me.FileBrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FileBrowseButton.Image = My.Resources.Resources.Open16
        Me.FileBrowseButton.Location = New System.Drawing.Point(376, 8)
        Me.FileBrowseButton.Name = "FileBrowseButton"
        Me.FileBrowseButton.Size = New System.Drawing.Size(24, 24)
        Me.FileBrowseButton.TabIndex = 1
        Me.FileBrowseButton.UseVisualStyleBackColor = True
        '
        'OpenDBDialog
        '
        Me.OpenDBDialog.DefaultExt = "s3db"
        Me.OpenDBDialog.Filter = "Database di SQLite (*.s3db;*.db)|*.s3db;*.db|Tutti i files (*.*)|*.*"
        Me.OpenDBDialog.Title = "Selezione file del database..."
        '
        'CryptedDBCheckBox
        '
        Me.CryptedDBCheckBox.AutoSize = True
        Me.CryptedDBCheckBox.Location = New System.Drawing.Point(77, 60)
        Me.CryptedDBCheckBox.Name = "CryptedDBCheckBox"
        Me.CryptedDBCheckBox.Size = New System.Drawing.Size(174, 17)
        Me.CryptedDBCheckBox.TabIndex = 3
        Me.CryptedDBCheckBox.Text = "Database protetto da password"
        Me.CryptedDBCheckBox.UseVisualStyleBackColor = True
        '
        'ReadOnlyCheckBox
        '
        Me.ReadOnlyCheckBox.AutoSize = True
        Me.ReadOnlyCheckBox.Location = New System.Drawing.Point(77, 37)
        Me.ReadOnlyCheckBox.Name = "ReadOnlyCheckBox"
        Me.ReadOnlyCheckBox.Size = New System.Drawing.Size(109, 17)
        Me.ReadOnlyCheckBox.TabIndex = 2
        Me.ReadOnlyCheckBox.Text = "Apri in sola lettura"
        Me.ReadOnlyCheckBox.UseVisualStyleBackColor = True
        '
        'SQLiteConnector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ReadOnlyCheckBox)
        Me.Controls.Add(Me.CryptedDBCheckBox)
        Me.Controls.Add(Me.FileBrowseButton)
        Me.Controls.Add(Me.FilenameTextBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkStorePassword)
        Me.Controls.Add(Me.PasswordTextBox)
        Me.Controls.Add(Me.Label4)
        Me.Name = "SQLiteConnector"
        Me.RegistryPath = "SOFTWARE\devenv\Default"
        Me.Size = New System.Drawing.Size(403, 126)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkStorePassword As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FilenameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FileBrowseButton As System.Windows.Forms.Button
    Friend WithEvents OpenDBDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents CryptedDBCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ReadOnlyCheckBox As System.Windows.Forms.CheckBox

End Class
End Namespace
