<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SerialSettingsControl
    Inherits System.Windows.Forms.UserControl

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
        Me.PortComboBox = New System.Windows.Forms.ComboBox()
        Me.PortLabel = New System.Windows.Forms.Label()
        Me.BaudrateComboBox = New System.Windows.Forms.ComboBox()
        Me.BaudrateLabel = New System.Windows.Forms.Label()
        Me.ParityComboBox = New System.Windows.Forms.ComboBox()
        Me.ParityLabel = New System.Windows.Forms.Label()
        Me.BitsComboBox = New System.Windows.Forms.ComboBox()
        Me.BitsLabel = New System.Windows.Forms.Label()
        Me.StopBitsComboBox = New System.Windows.Forms.ComboBox()
        Me.StopBitsLabel = New System.Windows.Forms.Label()
        Me.HandshakeComboBox = New System.Windows.Forms.ComboBox()
        Me.HandshakeLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'PortComboBox
        '
        Me.PortComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PortComboBox.FormattingEnabled = True
        Me.PortComboBox.Location = New System.Drawing.Point(74, 0)
        Me.PortComboBox.Name = "PortComboBox"
        Me.PortComboBox.Size = New System.Drawing.Size(127, 21)
        Me.PortComboBox.TabIndex = 1
        '
        'PortLabel
        '
        Me.PortLabel.AutoSize = True
        Me.PortLabel.Location = New System.Drawing.Point(0, 1)
        Me.PortLabel.Name = "PortLabel"
        Me.PortLabel.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.PortLabel.Size = New System.Drawing.Size(35, 16)
        Me.PortLabel.TabIndex = 0
        Me.PortLabel.Text = "Porta:"
        Me.PortLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BaudrateComboBox
        '
        Me.BaudrateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BaudrateComboBox.FormattingEnabled = True
        Me.BaudrateComboBox.Location = New System.Drawing.Point(74, 27)
        Me.BaudrateComboBox.Name = "BaudrateComboBox"
        Me.BaudrateComboBox.Size = New System.Drawing.Size(127, 21)
        Me.BaudrateComboBox.TabIndex = 2
        '
        'BaudrateLabel
        '
        Me.BaudrateLabel.AutoSize = True
        Me.BaudrateLabel.Location = New System.Drawing.Point(0, 27)
        Me.BaudrateLabel.Name = "BaudrateLabel"
        Me.BaudrateLabel.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.BaudrateLabel.Size = New System.Drawing.Size(53, 16)
        Me.BaudrateLabel.TabIndex = 1
        Me.BaudrateLabel.Text = "Baudrate:"
        Me.BaudrateLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ParityComboBox
        '
        Me.ParityComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ParityComboBox.FormattingEnabled = True
        Me.ParityComboBox.Location = New System.Drawing.Point(74, 54)
        Me.ParityComboBox.Name = "ParityComboBox"
        Me.ParityComboBox.Size = New System.Drawing.Size(127, 21)
        Me.ParityComboBox.TabIndex = 2
        '
        'ParityLabel
        '
        Me.ParityLabel.AutoSize = True
        Me.ParityLabel.Location = New System.Drawing.Point(0, 54)
        Me.ParityLabel.Name = "ParityLabel"
        Me.ParityLabel.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.ParityLabel.Size = New System.Drawing.Size(37, 16)
        Me.ParityLabel.TabIndex = 1
        Me.ParityLabel.Text = "Parità:"
        Me.ParityLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BitsComboBox
        '
        Me.BitsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BitsComboBox.FormattingEnabled = True
        Me.BitsComboBox.Location = New System.Drawing.Point(74, 81)
        Me.BitsComboBox.Name = "BitsComboBox"
        Me.BitsComboBox.Size = New System.Drawing.Size(127, 21)
        Me.BitsComboBox.TabIndex = 2
        '
        'BitsLabel
        '
        Me.BitsLabel.AutoSize = True
        Me.BitsLabel.Location = New System.Drawing.Point(0, 82)
        Me.BitsLabel.Name = "BitsLabel"
        Me.BitsLabel.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.BitsLabel.Size = New System.Drawing.Size(22, 16)
        Me.BitsLabel.TabIndex = 1
        Me.BitsLabel.Text = "Bit:"
        Me.BitsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StopBitsComboBox
        '
        Me.StopBitsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StopBitsComboBox.FormattingEnabled = True
        Me.StopBitsComboBox.Location = New System.Drawing.Point(74, 108)
        Me.StopBitsComboBox.Name = "StopBitsComboBox"
        Me.StopBitsComboBox.Size = New System.Drawing.Size(127, 21)
        Me.StopBitsComboBox.TabIndex = 2
        '
        'StopBitsLabel
        '
        Me.StopBitsLabel.AutoSize = True
        Me.StopBitsLabel.Location = New System.Drawing.Point(0, 109)
        Me.StopBitsLabel.Name = "StopBitsLabel"
        Me.StopBitsLabel.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.StopBitsLabel.Size = New System.Drawing.Size(32, 16)
        Me.StopBitsLabel.TabIndex = 1
        Me.StopBitsLabel.Text = "Stop:"
        Me.StopBitsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'HandshakeComboBox
        '
        Me.HandshakeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HandshakeComboBox.FormattingEnabled = True
        Me.HandshakeComboBox.Location = New System.Drawing.Point(74, 135)
        Me.HandshakeComboBox.Name = "HandshakeComboBox"
        Me.HandshakeComboBox.Size = New System.Drawing.Size(127, 21)
        Me.HandshakeComboBox.TabIndex = 2
        '
        'HandshakeLabel
        '
        Me.HandshakeLabel.AutoSize = True
        Me.HandshakeLabel.Location = New System.Drawing.Point(0, 135)
        Me.HandshakeLabel.Name = "HandshakeLabel"
        Me.HandshakeLabel.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.HandshakeLabel.Size = New System.Drawing.Size(65, 16)
        Me.HandshakeLabel.TabIndex = 1
        Me.HandshakeLabel.Text = "Handshake:"
        Me.HandshakeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SerialSettingsControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.HandshakeLabel)
        Me.Controls.Add(Me.StopBitsLabel)
        Me.Controls.Add(Me.BitsLabel)
        Me.Controls.Add(Me.ParityLabel)
        Me.Controls.Add(Me.BaudrateLabel)
        Me.Controls.Add(Me.PortLabel)
        Me.Controls.Add(Me.BaudrateComboBox)
        Me.Controls.Add(Me.StopBitsComboBox)
        Me.Controls.Add(Me.BitsComboBox)
        Me.Controls.Add(Me.ParityComboBox)
        Me.Controls.Add(Me.HandshakeComboBox)
        Me.Controls.Add(Me.PortComboBox)
        Me.Name = "SerialSettingsControl"
        Me.Size = New System.Drawing.Size(203, 158)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PortComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PortLabel As System.Windows.Forms.Label
    Friend WithEvents BaudrateComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents BaudrateLabel As System.Windows.Forms.Label
    Friend WithEvents ParityComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ParityLabel As System.Windows.Forms.Label
    Friend WithEvents BitsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents BitsLabel As System.Windows.Forms.Label
    Friend WithEvents StopBitsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents StopBitsLabel As System.Windows.Forms.Label
    Friend WithEvents HandshakeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents HandshakeLabel As System.Windows.Forms.Label

End Class
