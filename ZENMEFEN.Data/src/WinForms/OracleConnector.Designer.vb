Namespace WinForms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OracleConnector
    Inherits ZENMEFEN.Data.WinForms.ConnectorControlBase

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Tabs = New System.Windows.Forms.TabControl
        Me.TNSTabPage = New System.Windows.Forms.TabPage
        Me.TNSComboBox = New System.Windows.Forms.ComboBox
        Me.TNSLabel = New System.Windows.Forms.Label
        Me.TNSNamesLessTabPage = New System.Windows.Forms.TabPage
        Me.HostComboBox = New System.Windows.Forms.ComboBox
        Me.InstanceTextBox = New System.Windows.Forms.TextBox
        Me.InstanceLabel = New System.Windows.Forms.Label
        Me.EZConnectCheckBox = New System.Windows.Forms.CheckBox
        Me.DedicatedCheckBox = New System.Windows.Forms.CheckBox
        Me.OptionsLabel = New System.Windows.Forms.Label
        Me.ServiceNameTextBox = New System.Windows.Forms.TextBox
        Me.ServiceNameLabel = New System.Windows.Forms.Label
        Me.TCPPortTextBox = New System.Windows.Forms.TextBox
        Me.TCPPortLabel = New System.Windows.Forms.Label
        Me.OracleHostLabel = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtUsername = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmbAuthentication = New System.Windows.Forms.ComboBox
        Me.TxtAuthenticationLabel = New System.Windows.Forms.Label
        Me.chkStorePassword = New System.Windows.Forms.CheckBox
        Me.ProviderLabel = New System.Windows.Forms.Label
        Me.ProviderComboBox = New System.Windows.Forms.ComboBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Tabs.SuspendLayout()
        Me.TNSTabPage.SuspendLayout()
        Me.TNSNamesLessTabPage.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Tabs
        '
        Me.Tabs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Tabs.Controls.Add(Me.TNSTabPage)
        Me.Tabs.Controls.Add(Me.TNSNamesLessTabPage)
        Me.Tabs.Location = New System.Drawing.Point(0, 0)
        Me.Tabs.Name = "Tabs"
        Me.Tabs.SelectedIndex = 0
        Me.Tabs.Size = New System.Drawing.Size(442, 161)
        Me.Tabs.TabIndex = 0
        '
        'TNSTabPage
        '
        Me.TNSTabPage.Controls.Add(Me.TNSComboBox)
        Me.TNSTabPage.Controls.Add(Me.TNSLabel)
        Me.TNSTabPage.Location = New System.Drawing.Point(4, 22)
        Me.TNSTabPage.Name = "TNSTabPage"
        Me.TNSTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.TNSTabPage.Size = New System.Drawing.Size(434, 135)
        Me.TNSTabPage.TabIndex = 0
        Me.TNSTabPage.Text = "TNS"
        Me.TNSTabPage.UseVisualStyleBackColor = True
        '
        'TNSComboBox
        '
        Me.TNSComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TNSComboBox.FormattingEnabled = True
        Me.TNSComboBox.Location = New System.Drawing.Point(139, 16)
        Me.TNSComboBox.Name = "TNSComboBox"
        Me.TNSComboBox.Size = New System.Drawing.Size(280, 21)
        Me.TNSComboBox.TabIndex = 1
        '
        'TNSLabel
        '
        Me.TNSLabel.AutoSize = True
        Me.TNSLabel.Location = New System.Drawing.Point(6, 19)
        Me.TNSLabel.Name = "TNSLabel"
        Me.TNSLabel.Size = New System.Drawing.Size(63, 13)
        Me.TNSLabel.TabIndex = 0
        Me.TNSLabel.Text = "Nome TNS:"
        '
        'TNSNamesLessTabPage
        '
        Me.TNSNamesLessTabPage.Controls.Add(Me.HostComboBox)
        Me.TNSNamesLessTabPage.Controls.Add(Me.InstanceTextBox)
        Me.TNSNamesLessTabPage.Controls.Add(Me.InstanceLabel)
        Me.TNSNamesLessTabPage.Controls.Add(Me.EZConnectCheckBox)
        Me.TNSNamesLessTabPage.Controls.Add(Me.DedicatedCheckBox)
        Me.TNSNamesLessTabPage.Controls.Add(Me.OptionsLabel)
        Me.TNSNamesLessTabPage.Controls.Add(Me.ServiceNameTextBox)
        Me.TNSNamesLessTabPage.Controls.Add(Me.ServiceNameLabel)
        Me.TNSNamesLessTabPage.Controls.Add(Me.TCPPortTextBox)
        Me.TNSNamesLessTabPage.Controls.Add(Me.TCPPortLabel)
        Me.TNSNamesLessTabPage.Controls.Add(Me.OracleHostLabel)
        Me.TNSNamesLessTabPage.Location = New System.Drawing.Point(4, 22)
        Me.TNSNamesLessTabPage.Name = "TNSNamesLessTabPage"
        Me.TNSNamesLessTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.TNSNamesLessTabPage.Size = New System.Drawing.Size(434, 135)
        Me.TNSNamesLessTabPage.TabIndex = 1
        Me.TNSNamesLessTabPage.Text = "Specifica parametri"
        Me.TNSNamesLessTabPage.UseVisualStyleBackColor = True
        '
        'HostComboBox
        '
        Me.HostComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HostComboBox.FormattingEnabled = True
        Me.HostComboBox.Location = New System.Drawing.Point(139, 6)
        Me.HostComboBox.Name = "HostComboBox"
        Me.HostComboBox.Size = New System.Drawing.Size(280, 21)
        Me.HostComboBox.TabIndex = 0
        '
        'InstanceTextBox
        '
        Me.InstanceTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InstanceTextBox.Location = New System.Drawing.Point(139, 84)
        Me.InstanceTextBox.Name = "InstanceTextBox"
        Me.InstanceTextBox.Size = New System.Drawing.Size(280, 20)
        Me.InstanceTextBox.TabIndex = 3
        '
        'InstanceLabel
        '
        Me.InstanceLabel.AutoSize = True
        Me.InstanceLabel.Location = New System.Drawing.Point(6, 87)
        Me.InstanceLabel.Name = "InstanceLabel"
        Me.InstanceLabel.Size = New System.Drawing.Size(74, 13)
        Me.InstanceLabel.TabIndex = 13
        Me.InstanceLabel.Text = "Nome istanza:"
        '
        'EZConnectCheckBox
        '
        Me.EZConnectCheckBox.AutoSize = True
        Me.EZConnectCheckBox.Location = New System.Drawing.Point(214, 110)
        Me.EZConnectCheckBox.Name = "EZConnectCheckBox"
        Me.EZConnectCheckBox.Size = New System.Drawing.Size(105, 17)
        Me.EZConnectCheckBox.TabIndex = 5
        Me.EZConnectCheckBox.Text = "Usa EZ Connect"
        Me.EZConnectCheckBox.UseVisualStyleBackColor = True
        '
        'DedicatedCheckBox
        '
        Me.DedicatedCheckBox.AutoSize = True
        Me.DedicatedCheckBox.Checked = True
        Me.DedicatedCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DedicatedCheckBox.Location = New System.Drawing.Point(139, 110)
        Me.DedicatedCheckBox.Name = "DedicatedCheckBox"
        Me.DedicatedCheckBox.Size = New System.Drawing.Size(69, 17)
        Me.DedicatedCheckBox.TabIndex = 4
        Me.DedicatedCheckBox.Text = "Dedicato"
        Me.DedicatedCheckBox.UseVisualStyleBackColor = True
        '
        'OptionsLabel
        '
        Me.OptionsLabel.AutoSize = True
        Me.OptionsLabel.Location = New System.Drawing.Point(6, 111)
        Me.OptionsLabel.Name = "OptionsLabel"
        Me.OptionsLabel.Size = New System.Drawing.Size(45, 13)
        Me.OptionsLabel.TabIndex = 10
        Me.OptionsLabel.Text = "Opzioni:"
        '
        'ServiceNameTextBox
        '
        Me.ServiceNameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ServiceNameTextBox.Location = New System.Drawing.Point(139, 58)
        Me.ServiceNameTextBox.Name = "ServiceNameTextBox"
        Me.ServiceNameTextBox.Size = New System.Drawing.Size(280, 20)
        Me.ServiceNameTextBox.TabIndex = 2
        '
        'ServiceNameLabel
        '
        Me.ServiceNameLabel.AutoSize = True
        Me.ServiceNameLabel.Location = New System.Drawing.Point(6, 61)
        Me.ServiceNameLabel.Name = "ServiceNameLabel"
        Me.ServiceNameLabel.Size = New System.Drawing.Size(76, 13)
        Me.ServiceNameLabel.TabIndex = 8
        Me.ServiceNameLabel.Text = "Nome servizio:"
        '
        'TCPPortTextBox
        '
        Me.TCPPortTextBox.Location = New System.Drawing.Point(139, 32)
        Me.TCPPortTextBox.Name = "TCPPortTextBox"
        Me.TCPPortTextBox.Size = New System.Drawing.Size(79, 20)
        Me.TCPPortTextBox.TabIndex = 1
        Me.TCPPortTextBox.Text = "1521"
        '
        'TCPPortLabel
        '
        Me.TCPPortLabel.AutoSize = True
        Me.TCPPortLabel.Location = New System.Drawing.Point(6, 35)
        Me.TCPPortLabel.Name = "TCPPortLabel"
        Me.TCPPortLabel.Size = New System.Drawing.Size(59, 13)
        Me.TCPPortLabel.TabIndex = 4
        Me.TCPPortLabel.Text = "Porta TCP:"
        '
        'OracleHostLabel
        '
        Me.OracleHostLabel.AutoSize = True
        Me.OracleHostLabel.Location = New System.Drawing.Point(6, 9)
        Me.OracleHostLabel.Name = "OracleHostLabel"
        Me.OracleHostLabel.Size = New System.Drawing.Size(64, 13)
        Me.OracleHostLabel.TabIndex = 2
        Me.OracleHostLabel.Text = "Host oracle:"
        '
        'txtPassword
        '
        Me.txtPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPassword.Location = New System.Drawing.Point(164, 220)
        Me.txtPassword.MaxLength = 256
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(259, 20)
        Me.txtPassword.TabIndex = 3
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(24, 223)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 13)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Password:"
        '
        'txtUsername
        '
        Me.txtUsername.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUsername.Location = New System.Drawing.Point(164, 194)
        Me.txtUsername.MaxLength = 256
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.Size = New System.Drawing.Size(259, 20)
        Me.txtUsername.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(24, 194)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(134, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Nome account di accesso:"
        '
        'cmbAuthentication
        '
        Me.cmbAuthentication.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbAuthentication.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAuthentication.FormattingEnabled = True
        Me.cmbAuthentication.Items.AddRange(New Object() {"Autenticazione SSPI", "Autenticazione di Oracle"})
        Me.cmbAuthentication.Location = New System.Drawing.Point(143, 167)
        Me.cmbAuthentication.Name = "cmbAuthentication"
        Me.cmbAuthentication.Size = New System.Drawing.Size(280, 21)
        Me.cmbAuthentication.TabIndex = 1
        '
        'TxtAuthenticationLabel
        '
        Me.TxtAuthenticationLabel.AutoSize = True
        Me.TxtAuthenticationLabel.Location = New System.Drawing.Point(10, 170)
        Me.TxtAuthenticationLabel.Name = "TxtAuthenticationLabel"
        Me.TxtAuthenticationLabel.Size = New System.Drawing.Size(80, 13)
        Me.TxtAuthenticationLabel.TabIndex = 8
        Me.TxtAuthenticationLabel.Text = "Autenticazione:"
        '
        'chkStorePassword
        '
        Me.chkStorePassword.AutoSize = True
        Me.chkStorePassword.Location = New System.Drawing.Point(164, 246)
        Me.chkStorePassword.Name = "chkStorePassword"
        Me.chkStorePassword.Size = New System.Drawing.Size(124, 17)
        Me.chkStorePassword.TabIndex = 4
        Me.chkStorePassword.Text = "Memorizza password"
        Me.chkStorePassword.UseVisualStyleBackColor = True
        '
        'ProviderLabel
        '
        Me.ProviderLabel.AutoSize = True
        Me.ProviderLabel.Location = New System.Drawing.Point(10, 6)
        Me.ProviderLabel.Name = "ProviderLabel"
        Me.ProviderLabel.Size = New System.Drawing.Size(173, 13)
        Me.ProviderLabel.TabIndex = 14
        Me.ProviderLabel.Text = "Provider da utilizzare per la verifica:"
        '
        'ProviderComboBox
        '
        Me.ProviderComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProviderComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ProviderComboBox.FormattingEnabled = True
        Me.ProviderComboBox.Items.AddRange(New Object() {"Microsoft Oracle provider 2.0", "Sun Oracle DataAccess"})
        Me.ProviderComboBox.Location = New System.Drawing.Point(189, 3)
        Me.ProviderComboBox.Name = "ProviderComboBox"
        Me.ProviderComboBox.Size = New System.Drawing.Size(234, 21)
        Me.ProviderComboBox.TabIndex = 13
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Info
        Me.Panel1.Controls.Add(Me.ProviderComboBox)
        Me.Panel1.Controls.Add(Me.ProviderLabel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 289)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(442, 27)
        Me.Panel1.TabIndex = 15
        '
        'OracleConnector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.chkStorePassword)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.Tabs)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TxtAuthenticationLabel)
        Me.Controls.Add(Me.txtUsername)
        Me.Controls.Add(Me.cmbAuthentication)
        Me.Controls.Add(Me.Label3)
        Me.Name = "OracleConnector"
        Me.RegistryPath = "SOFTWARE\devenv\Default"
        Me.Size = New System.Drawing.Size(442, 316)
        Me.Tabs.ResumeLayout(False)
        Me.TNSTabPage.ResumeLayout(False)
        Me.TNSTabPage.PerformLayout()
        Me.TNSNamesLessTabPage.ResumeLayout(False)
        Me.TNSNamesLessTabPage.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Tabs As System.Windows.Forms.TabControl
    Friend WithEvents TNSTabPage As System.Windows.Forms.TabPage
    Friend WithEvents TNSNamesLessTabPage As System.Windows.Forms.TabPage
    Friend WithEvents TNSLabel As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbAuthentication As System.Windows.Forms.ComboBox
    Friend WithEvents TxtAuthenticationLabel As System.Windows.Forms.Label
    Friend WithEvents ServiceNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ServiceNameLabel As System.Windows.Forms.Label
    Friend WithEvents TCPPortTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TCPPortLabel As System.Windows.Forms.Label
    Friend WithEvents OracleHostLabel As System.Windows.Forms.Label
    Friend WithEvents OptionsLabel As System.Windows.Forms.Label
    Friend WithEvents EZConnectCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DedicatedCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents InstanceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents InstanceLabel As System.Windows.Forms.Label
    Friend WithEvents TNSComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents HostComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents chkStorePassword As System.Windows.Forms.CheckBox
    Friend WithEvents ProviderLabel As System.Windows.Forms.Label
    Friend WithEvents ProviderComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

End Class
End Namespace
