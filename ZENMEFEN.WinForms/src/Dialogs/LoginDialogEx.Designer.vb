Namespace Dialogs

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class LoginDialogEx
        Inherits System.Windows.Forms.Form

        'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoginDialogEx))
            Me.SubtitleBarLabel = New System.Windows.Forms.Label()
            Me.AuthTypeLabel = New System.Windows.Forms.Label()
            Me.WindowsAuthRadioButton = New System.Windows.Forms.RadioButton()
            Me.UserPassAuthRadioButton = New System.Windows.Forms.RadioButton()
            Me.UsernameLabel = New System.Windows.Forms.Label()
            Me.UsernameTextBox = New System.Windows.Forms.TextBox()
            Me.PasswordTextBox = New System.Windows.Forms.TextBox()
            Me.PasswordLabel = New System.Windows.Forms.Label()
            Me.OKBtn = New System.Windows.Forms.Button()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.CancelBtn = New System.Windows.Forms.Button()
            Me.ErrorLabel = New System.Windows.Forms.Label()
            Me.SuspendLayout()
            '
            'SubtitleBarLabel
            '
            Me.SubtitleBarLabel.BackColor = System.Drawing.SystemColors.GradientActiveCaption
            Me.SubtitleBarLabel.Dock = System.Windows.Forms.DockStyle.Top
            Me.SubtitleBarLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.SubtitleBarLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
            Me.SubtitleBarLabel.Location = New System.Drawing.Point(0, 0)
            Me.SubtitleBarLabel.Name = "SubtitleBarLabel"
            Me.SubtitleBarLabel.Size = New System.Drawing.Size(456, 44)
            Me.SubtitleBarLabel.TabIndex = 1
            Me.SubtitleBarLabel.Text = "Effettuare l'autenticazione per effettuare l'accesso a {0}"
            Me.SubtitleBarLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'AuthTypeLabel
            '
            Me.AuthTypeLabel.AutoSize = True
            Me.AuthTypeLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.AuthTypeLabel.Location = New System.Drawing.Point(100, 73)
            Me.AuthTypeLabel.Name = "AuthTypeLabel"
            Me.AuthTypeLabel.Size = New System.Drawing.Size(129, 20)
            Me.AuthTypeLabel.TabIndex = 2
            Me.AuthTypeLabel.Text = "Autenticazione"
            '
            'WindowsAuthRadioButton
            '
            Me.WindowsAuthRadioButton.AutoSize = True
            Me.WindowsAuthRadioButton.Checked = True
            Me.WindowsAuthRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.WindowsAuthRadioButton.Location = New System.Drawing.Point(104, 96)
            Me.WindowsAuthRadioButton.Name = "WindowsAuthRadioButton"
            Me.WindowsAuthRadioButton.Size = New System.Drawing.Size(91, 24)
            Me.WindowsAuthRadioButton.TabIndex = 3
            Me.WindowsAuthRadioButton.TabStop = True
            Me.WindowsAuthRadioButton.Text = "Windows"
            Me.WindowsAuthRadioButton.UseVisualStyleBackColor = True
            '
            'UserPassAuthRadioButton
            '
            Me.UserPassAuthRadioButton.AutoSize = True
            Me.UserPassAuthRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.UserPassAuthRadioButton.Location = New System.Drawing.Point(223, 96)
            Me.UserPassAuthRadioButton.Name = "UserPassAuthRadioButton"
            Me.UserPassAuthRadioButton.Size = New System.Drawing.Size(199, 24)
            Me.UserPassAuthRadioButton.TabIndex = 4
            Me.UserPassAuthRadioButton.Text = "Nome utente / password"
            Me.UserPassAuthRadioButton.UseVisualStyleBackColor = True
            '
            'UsernameLabel
            '
            Me.UsernameLabel.AutoSize = True
            Me.UsernameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.UsernameLabel.Location = New System.Drawing.Point(100, 133)
            Me.UsernameLabel.Name = "UsernameLabel"
            Me.UsernameLabel.Size = New System.Drawing.Size(117, 20)
            Me.UsernameLabel.TabIndex = 5
            Me.UsernameLabel.Text = "Nome utente:"
            '
            'UsernameTextBox
            '
            Me.UsernameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.UsernameTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.UsernameTextBox.Location = New System.Drawing.Point(223, 128)
            Me.UsernameTextBox.Name = "UsernameTextBox"
            Me.UsernameTextBox.ReadOnly = True
            Me.UsernameTextBox.Size = New System.Drawing.Size(216, 26)
            Me.UsernameTextBox.TabIndex = 6
            '
            'PasswordTextBox
            '
            Me.PasswordTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.PasswordTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.PasswordTextBox.Location = New System.Drawing.Point(223, 160)
            Me.PasswordTextBox.Name = "PasswordTextBox"
            Me.PasswordTextBox.ReadOnly = True
            Me.PasswordTextBox.Size = New System.Drawing.Size(216, 26)
            Me.PasswordTextBox.TabIndex = 8
            Me.PasswordTextBox.UseSystemPasswordChar = True
            '
            'PasswordLabel
            '
            Me.PasswordLabel.AutoSize = True
            Me.PasswordLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.PasswordLabel.Location = New System.Drawing.Point(100, 165)
            Me.PasswordLabel.Name = "PasswordLabel"
            Me.PasswordLabel.Size = New System.Drawing.Size(91, 20)
            Me.PasswordLabel.TabIndex = 7
            Me.PasswordLabel.Text = "Password:"
            '
            'OKBtn
            '
            Me.OKBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.OKBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.OKBtn.Image = Global.ZENMEFEN.WinForms.My.Resources.Resources.Spunta32
            Me.OKBtn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.OKBtn.Location = New System.Drawing.Point(221, 246)
            Me.OKBtn.Name = "OKBtn"
            Me.OKBtn.Size = New System.Drawing.Size(106, 42)
            Me.OKBtn.TabIndex = 9
            Me.OKBtn.Text = "&OK"
            Me.OKBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
            Me.OKBtn.UseVisualStyleBackColor = True
            '
            'Label1
            '
            Me.Label1.Image = Global.ZENMEFEN.WinForms.My.Resources.Resources.Key128
            Me.Label1.Location = New System.Drawing.Point(0, 59)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(94, 128)
            Me.Label1.TabIndex = 0
            '
            'CancelBtn
            '
            Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.CancelBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.CancelBtn.Image = Global.ZENMEFEN.WinForms.My.Resources.Resources.Cancel32
            Me.CancelBtn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.CancelBtn.Location = New System.Drawing.Point(333, 246)
            Me.CancelBtn.Name = "CancelBtn"
            Me.CancelBtn.Size = New System.Drawing.Size(106, 42)
            Me.CancelBtn.TabIndex = 10
            Me.CancelBtn.Text = "&Annulla"
            Me.CancelBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
            Me.CancelBtn.UseVisualStyleBackColor = True
            '
            'ErrorLabel
            '
            Me.ErrorLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ErrorLabel.BackColor = System.Drawing.Color.Red
            Me.ErrorLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.ErrorLabel.ForeColor = System.Drawing.Color.White
            Me.ErrorLabel.Location = New System.Drawing.Point(104, 193)
            Me.ErrorLabel.Name = "ErrorLabel"
            Me.ErrorLabel.Size = New System.Drawing.Size(335, 46)
            Me.ErrorLabel.TabIndex = 11
            Me.ErrorLabel.Visible = False
            '
            'LoginDialogEx
            '
            Me.AcceptButton = Me.OKBtn
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.CancelButton = Me.CancelBtn
            Me.ClientSize = New System.Drawing.Size(456, 300)
            Me.Controls.Add(Me.ErrorLabel)
            Me.Controls.Add(Me.CancelBtn)
            Me.Controls.Add(Me.OKBtn)
            Me.Controls.Add(Me.PasswordTextBox)
            Me.Controls.Add(Me.PasswordLabel)
            Me.Controls.Add(Me.UsernameTextBox)
            Me.Controls.Add(Me.UsernameLabel)
            Me.Controls.Add(Me.UserPassAuthRadioButton)
            Me.Controls.Add(Me.WindowsAuthRadioButton)
            Me.Controls.Add(Me.AuthTypeLabel)
            Me.Controls.Add(Me.SubtitleBarLabel)
            Me.Controls.Add(Me.Label1)
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "LoginDialogEx"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "Login"
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub

        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents SubtitleBarLabel As System.Windows.Forms.Label
        Friend WithEvents AuthTypeLabel As System.Windows.Forms.Label
        Friend WithEvents WindowsAuthRadioButton As System.Windows.Forms.RadioButton
        Friend WithEvents UserPassAuthRadioButton As System.Windows.Forms.RadioButton
        Friend WithEvents UsernameLabel As System.Windows.Forms.Label
        Friend WithEvents UsernameTextBox As System.Windows.Forms.TextBox
        Friend WithEvents PasswordTextBox As System.Windows.Forms.TextBox
        Friend WithEvents PasswordLabel As System.Windows.Forms.Label
        Friend WithEvents OKBtn As System.Windows.Forms.Button
        Friend WithEvents CancelBtn As System.Windows.Forms.Button
        Friend WithEvents ErrorLabel As System.Windows.Forms.Label
    End Class

End Namespace
