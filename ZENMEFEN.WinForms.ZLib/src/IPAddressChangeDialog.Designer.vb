<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IPAddressChangeDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IPAddressChangeDialog))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.OKBtn = New System.Windows.Forms.Button()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.IPAddressTextbox = New System.Windows.Forms.TextBox()
        Me.components = New System.ComponentModel.Container()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.LeftPictureBox = New System.Windows.Forms.PictureBox()
        Me.UpdateTermCheckBox = New System.Windows.Forms.CheckBox()
        Me.ToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.UDPPortNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.TCPPortNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.UpdatePanel = New System.Windows.Forms.Panel()
        Me.GatewayLabel = New System.Windows.Forms.Label()
        Me.GatewayTextBox = New System.Windows.Forms.TextBox()
        Me.SubnetMaskLabel = New System.Windows.Forms.Label()
        Me.SubnetMaskTextBox = New System.Windows.Forms.TextBox()
        Me.DHCPRadioButton = New System.Windows.Forms.RadioButton()
        Me.StaticIPRadioButton = New System.Windows.Forms.RadioButton()
        Me.UDPPortLabel = New System.Windows.Forms.Label()
        Me.TCPPortLabel = New System.Windows.Forms.Label()
        Me.PortsTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LeftPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UDPPortNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TCPPortNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UpdatePanel.SuspendLayout()
        Me.PortsTableLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CancelBtn)
        Me.Panel1.Controls.Add(Me.OKBtn)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 417)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(475, 63)
        Me.Panel1.TabIndex = 1
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelBtn.Image = Global.ZENMEFEN.WinForms.ZLib.My.Resources.Resources.Cancel32
        Me.CancelBtn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CancelBtn.Location = New System.Drawing.Point(342, 6)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(110, 49)
        Me.CancelBtn.TabIndex = 1
        Me.CancelBtn.Text = "Annulla"
        Me.CancelBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'OKBtn
        '
        Me.OKBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OKBtn.Image = Global.ZENMEFEN.WinForms.ZLib.My.Resources.Resources.Spunta32
        Me.OKBtn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.OKBtn.Location = New System.Drawing.Point(226, 6)
        Me.OKBtn.Name = "OKBtn"
        Me.OKBtn.Size = New System.Drawing.Size(110, 49)
        Me.OKBtn.TabIndex = 0
        Me.OKBtn.Text = "OK"
        Me.OKBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.OKBtn.UseVisualStyleBackColor = True
        '
        'TitleLabel
        '
        Me.TitleLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleLabel.Location = New System.Drawing.Point(128, 0)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(347, 51)
        Me.TitleLabel.TabIndex = 2
        Me.TitleLabel.Text = "Modifica l'indirizzo IP del terminale {0}:"
        '
        'IPAddressTextbox
        '
        Me.IPAddressTextbox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.IPAddressTextbox.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IPAddressTextbox.Location = New System.Drawing.Point(134, 114)
        Me.IPAddressTextbox.MaxLength = 15
        Me.IPAddressTextbox.Name = "IPAddressTextbox"
        Me.IPAddressTextbox.Size = New System.Drawing.Size(318, 38)
        Me.IPAddressTextbox.TabIndex = 0
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'LeftPictureBox
        '
        Me.LeftPictureBox.Dock = System.Windows.Forms.DockStyle.Left
        Me.LeftPictureBox.Image = CType(resources.GetObject("LeftPictureBox.Image"), System.Drawing.Image)
        Me.LeftPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.LeftPictureBox.Name = "LeftPictureBox"
        Me.LeftPictureBox.Size = New System.Drawing.Size(128, 417)
        Me.LeftPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.LeftPictureBox.TabIndex = 4
        Me.LeftPictureBox.TabStop = False
        '
        'UpdateTermCheckBox
        '
        Me.UpdateTermCheckBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpdateTermCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.UpdateTermCheckBox.Location = New System.Drawing.Point(8, 0)
        Me.UpdateTermCheckBox.Name = "UpdateTermCheckBox"
        Me.UpdateTermCheckBox.Size = New System.Drawing.Size(329, 24)
        Me.UpdateTermCheckBox.TabIndex = 0
        Me.UpdateTermCheckBox.Text = "Aggiorna l'indirizzo/porte nel terminale"
        Me.ToolTips.SetToolTip(Me.UpdateTermCheckBox, resources.GetString("UpdateTermCheckBox.ToolTip"))
        Me.UpdateTermCheckBox.UseVisualStyleBackColor = True
        '
        'ToolTips
        '
        Me.ToolTips.IsBalloon = True
        Me.ToolTips.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTips.ToolTipTitle = "Informazioni campo"
        '
        'UDPPortNumericUpDown
        '
        Me.UDPPortNumericUpDown.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UDPPortNumericUpDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UDPPortNumericUpDown.Location = New System.Drawing.Point(3, 28)
        Me.UDPPortNumericUpDown.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.UDPPortNumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.UDPPortNumericUpDown.Name = "UDPPortNumericUpDown"
        Me.UDPPortNumericUpDown.Size = New System.Drawing.Size(153, 38)
        Me.UDPPortNumericUpDown.TabIndex = 6
        Me.ToolTips.SetToolTip(Me.UDPPortNumericUpDown, "Porta sulla quale comunicare con il protocollo UDP (default) o (se non si aggiorn" & _
        "a l'indirizzo nel terminale) la porta con cui raggiungere il terminale attraverso" & _
        " il protocollo in uso")
        Me.UDPPortNumericUpDown.Value = New Decimal(New Integer() {4370, 0, 0, 0})
        '
        'TCPPortNumericUpDown
        '
        Me.TCPPortNumericUpDown.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TCPPortNumericUpDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TCPPortNumericUpDown.Location = New System.Drawing.Point(162, 28)
        Me.TCPPortNumericUpDown.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.TCPPortNumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TCPPortNumericUpDown.Name = "TCPPortNumericUpDown"
        Me.TCPPortNumericUpDown.Size = New System.Drawing.Size(153, 38)
        Me.TCPPortNumericUpDown.TabIndex = 7
        Me.ToolTips.SetToolTip(Me.TCPPortNumericUpDown, "Porta sulla quale comunicare con il protocollo TCP")
        Me.TCPPortNumericUpDown.Value = New Decimal(New Integer() {4370, 0, 0, 0})
        '
        'UpdatePanel
        '
        Me.UpdatePanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpdatePanel.Controls.Add(Me.GatewayLabel)
        Me.UpdatePanel.Controls.Add(Me.GatewayTextBox)
        Me.UpdatePanel.Controls.Add(Me.SubnetMaskLabel)
        Me.UpdatePanel.Controls.Add(Me.SubnetMaskTextBox)
        Me.UpdatePanel.Controls.Add(Me.UpdateTermCheckBox)
        Me.UpdatePanel.Location = New System.Drawing.Point(126, 241)
        Me.UpdatePanel.Name = "UpdatePanel"
        Me.UpdatePanel.Size = New System.Drawing.Size(349, 176)
        Me.UpdatePanel.TabIndex = 6
        '
        'GatewayLabel
        '
        Me.GatewayLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GatewayLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GatewayLabel.Location = New System.Drawing.Point(8, 99)
        Me.GatewayLabel.Name = "GatewayLabel"
        Me.GatewayLabel.Size = New System.Drawing.Size(329, 28)
        Me.GatewayLabel.TabIndex = 9
        Me.GatewayLabel.Text = "Gateway:"
        '
        'GatewayTextBox
        '
        Me.GatewayTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GatewayTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GatewayTextBox.Location = New System.Drawing.Point(8, 130)
        Me.GatewayTextBox.MaxLength = 15
        Me.GatewayTextBox.Name = "GatewayTextBox"
        Me.GatewayTextBox.ReadOnly = True
        Me.GatewayTextBox.Size = New System.Drawing.Size(318, 38)
        Me.GatewayTextBox.TabIndex = 2
        '
        'SubnetMaskLabel
        '
        Me.SubnetMaskLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SubnetMaskLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SubnetMaskLabel.Location = New System.Drawing.Point(8, 27)
        Me.SubnetMaskLabel.Name = "SubnetMaskLabel"
        Me.SubnetMaskLabel.Size = New System.Drawing.Size(329, 28)
        Me.SubnetMaskLabel.TabIndex = 7
        Me.SubnetMaskLabel.Text = "Subnet mask:"
        '
        'SubnetMaskTextBox
        '
        Me.SubnetMaskTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SubnetMaskTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SubnetMaskTextBox.Location = New System.Drawing.Point(8, 58)
        Me.SubnetMaskTextBox.MaxLength = 15
        Me.SubnetMaskTextBox.Name = "SubnetMaskTextBox"
        Me.SubnetMaskTextBox.ReadOnly = True
        Me.SubnetMaskTextBox.Size = New System.Drawing.Size(318, 38)
        Me.SubnetMaskTextBox.TabIndex = 1
        '
        'DHCPRadioButton
        '
        Me.DHCPRadioButton.AutoSize = True
        Me.DHCPRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DHCPRadioButton.Location = New System.Drawing.Point(135, 54)
        Me.DHCPRadioButton.Name = "DHCPRadioButton"
        Me.DHCPRadioButton.Size = New System.Drawing.Size(268, 24)
        Me.DHCPRadioButton.TabIndex = 10
        Me.DHCPRadioButton.TabStop = True
        Me.DHCPRadioButton.Text = "Impostazioni automatiche (DHCP)"
        Me.DHCPRadioButton.UseVisualStyleBackColor = True
        '
        'StaticIPRadioButton
        '
        Me.StaticIPRadioButton.AutoSize = True
        Me.StaticIPRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StaticIPRadioButton.Location = New System.Drawing.Point(135, 84)
        Me.StaticIPRadioButton.Name = "StaticIPRadioButton"
        Me.StaticIPRadioButton.Size = New System.Drawing.Size(317, 24)
        Me.StaticIPRadioButton.TabIndex = 11
        Me.StaticIPRadioButton.TabStop = True
        Me.StaticIPRadioButton.Text = "Impostazioni manuali (indirizzo IP statico)"
        Me.StaticIPRadioButton.UseVisualStyleBackColor = True
        '
        'UDPPortLabel
        '
        Me.UDPPortLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UDPPortLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UDPPortLabel.Location = New System.Drawing.Point(3, 0)
        Me.UDPPortLabel.Name = "UDPPortLabel"
        Me.UDPPortLabel.Size = New System.Drawing.Size(153, 25)
        Me.UDPPortLabel.TabIndex = 3
        Me.UDPPortLabel.Text = "Porta UDP:"
        '
        'TCPPortLabel
        '
        Me.TCPPortLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TCPPortLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TCPPortLabel.Location = New System.Drawing.Point(162, 0)
        Me.TCPPortLabel.Name = "TCPPortLabel"
        Me.TCPPortLabel.Size = New System.Drawing.Size(153, 25)
        Me.TCPPortLabel.TabIndex = 5
        Me.TCPPortLabel.Text = "Porta TCP:"
        '
        'PortsTableLayoutPanel
        '
        Me.PortsTableLayoutPanel.ColumnCount = 2
        Me.PortsTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.PortsTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.PortsTableLayoutPanel.Controls.Add(Me.TCPPortNumericUpDown, 1, 1)
        Me.PortsTableLayoutPanel.Controls.Add(Me.TCPPortLabel, 1, 0)
        Me.PortsTableLayoutPanel.Controls.Add(Me.UDPPortLabel, 0, 0)
        Me.PortsTableLayoutPanel.Controls.Add(Me.UDPPortNumericUpDown, 0, 1)
        Me.PortsTableLayoutPanel.Location = New System.Drawing.Point(134, 158)
        Me.PortsTableLayoutPanel.Name = "PortsTableLayoutPanel"
        Me.PortsTableLayoutPanel.RowCount = 2
        Me.PortsTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.PortsTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PortsTableLayoutPanel.Size = New System.Drawing.Size(318, 77)
        Me.PortsTableLayoutPanel.TabIndex = 7
        '
        'IPAddressChangeDialog
        '
        Me.AcceptButton = Me.OKBtn
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(475, 480)
        Me.Controls.Add(Me.StaticIPRadioButton)
        Me.Controls.Add(Me.DHCPRadioButton)
        Me.Controls.Add(Me.PortsTableLayoutPanel)
        Me.Controls.Add(Me.UpdatePanel)
        Me.Controls.Add(Me.IPAddressTextbox)
        Me.Controls.Add(Me.TitleLabel)
        Me.Controls.Add(Me.LeftPictureBox)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "IPAddressChangeDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Modifica indirizzo IP"
        Me.Panel1.ResumeLayout(False)
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LeftPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UDPPortNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TCPPortNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UpdatePanel.ResumeLayout(False)
        Me.UpdatePanel.PerformLayout()
        Me.PortsTableLayoutPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents OKBtn As System.Windows.Forms.Button
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents IPAddressTextbox As System.Windows.Forms.TextBox
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents LeftPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents UpdateTermCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTips As System.Windows.Forms.ToolTip
    Friend WithEvents UpdatePanel As System.Windows.Forms.Panel
    Friend WithEvents GatewayLabel As System.Windows.Forms.Label
    Friend WithEvents GatewayTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SubnetMaskLabel As System.Windows.Forms.Label
    Friend WithEvents SubnetMaskTextBox As System.Windows.Forms.TextBox
    Friend WithEvents StaticIPRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DHCPRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PortsTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TCPPortNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents TCPPortLabel As System.Windows.Forms.Label
    Friend WithEvents UDPPortLabel As System.Windows.Forms.Label
    Friend WithEvents UDPPortNumericUpDown As System.Windows.Forms.NumericUpDown
End Class
