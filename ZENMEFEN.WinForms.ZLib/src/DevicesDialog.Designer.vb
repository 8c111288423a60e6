<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DevicesDialog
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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.DevicesListView = New System.Windows.Forms.ListView()
        Me.DevicesImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.AddressPanel = New System.Windows.Forms.Panel()
        Me.AddressLabel = New System.Windows.Forms.Label()
        Me.AddressTextBox = New System.Windows.Forms.TextBox()
        Me.AddAddressBtn = New System.Windows.Forms.Button()
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.SearchBtn = New System.Windows.Forms.Button()
        Me.OKBtn = New System.Windows.Forms.Button()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.AddressPanel.SuspendLayout()
        Me.BottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescriptionLabel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Padding = New System.Windows.Forms.Padding(6)
        Me.DescriptionLabel.Size = New System.Drawing.Size(584, 51)
        Me.DescriptionLabel.TabIndex = 3
        '
        'DevicesListView
        '
        Me.DevicesListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DevicesListView.HideSelection = False
        Me.DevicesListView.LargeImageList = Me.DevicesImageList
        Me.DevicesListView.Location = New System.Drawing.Point(0, 51)
        Me.DevicesListView.Name = "DevicesListView"
        Me.DevicesListView.Size = New System.Drawing.Size(584, 237)
        Me.DevicesListView.TabIndex = 0
        Me.DevicesListView.UseCompatibleStateImageBehavior = False
        '
        'DevicesImageList
        '
        Me.DevicesImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.DevicesImageList.ImageSize = New System.Drawing.Size(64, 64)
        Me.DevicesImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'AddressPanel
        '
        Me.AddressPanel.Controls.Add(Me.AddAddressBtn)
        Me.AddressPanel.Controls.Add(Me.AddressTextBox)
        Me.AddressPanel.Controls.Add(Me.AddressLabel)
        Me.AddressPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.AddressPanel.Location = New System.Drawing.Point(0, 288)
        Me.AddressPanel.Name = "AddressPanel"
        Me.AddressPanel.Size = New System.Drawing.Size(584, 40)
        Me.AddressPanel.TabIndex = 1
        '
        'AddressLabel
        '
        Me.AddressLabel.AutoSize = True
        Me.AddressLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AddressLabel.Location = New System.Drawing.Point(8, 10)
        Me.AddressLabel.Name = "AddressLabel"
        Me.AddressLabel.Size = New System.Drawing.Size(74, 20)
        Me.AddressLabel.TabIndex = 2
        Me.AddressLabel.Text = "Indirizzo:"
        '
        'AddressTextBox
        '
        Me.AddressTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddressTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AddressTextBox.Location = New System.Drawing.Point(88, 7)
        Me.AddressTextBox.Name = "AddressTextBox"
        Me.AddressTextBox.Size = New System.Drawing.Size(372, 26)
        Me.AddressTextBox.TabIndex = 0
        '
        'AddAddressBtn
        '
        Me.AddAddressBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddAddressBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AddAddressBtn.Location = New System.Drawing.Point(466, 5)
        Me.AddAddressBtn.Name = "AddAddressBtn"
        Me.AddAddressBtn.Size = New System.Drawing.Size(110, 30)
        Me.AddAddressBtn.TabIndex = 1
        Me.AddAddressBtn.Text = "Aggiungi"
        Me.AddAddressBtn.UseVisualStyleBackColor = True
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.SearchBtn)
        Me.BottomPanel.Controls.Add(Me.OKBtn)
        Me.BottomPanel.Controls.Add(Me.CancelBtn)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(0, 328)
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.Size = New System.Drawing.Size(584, 63)
        Me.BottomPanel.TabIndex = 2
        '
        'SearchBtn
        '
        Me.SearchBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SearchBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SearchBtn.Location = New System.Drawing.Point(12, 6)
        Me.SearchBtn.Name = "SearchBtn"
        Me.SearchBtn.Size = New System.Drawing.Size(160, 49)
        Me.SearchBtn.TabIndex = 2
        Me.SearchBtn.Text = "Cerca terminali"
        Me.SearchBtn.UseVisualStyleBackColor = True
        '
        'OKBtn
        '
        Me.OKBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OKBtn.Image = Global.ZENMEFEN.WinForms.ZLib.My.Resources.Resources.Spunta32
        Me.OKBtn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.OKBtn.Location = New System.Drawing.Point(346, 6)
        Me.OKBtn.Name = "OKBtn"
        Me.OKBtn.Size = New System.Drawing.Size(110, 49)
        Me.OKBtn.TabIndex = 0
        Me.OKBtn.Text = "OK"
        Me.OKBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.OKBtn.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelBtn.Image = Global.ZENMEFEN.WinForms.ZLib.My.Resources.Resources.Cancel32
        Me.CancelBtn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CancelBtn.Location = New System.Drawing.Point(462, 6)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(110, 49)
        Me.CancelBtn.TabIndex = 1
        Me.CancelBtn.Text = "Annulla"
        Me.CancelBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'DevicesDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(584, 391)
        Me.Controls.Add(Me.DevicesListView)
        Me.Controls.Add(Me.AddressPanel)
        Me.Controls.Add(Me.BottomPanel)
        Me.Controls.Add(Me.DescriptionLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DevicesDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Terminali"
        Me.AddressPanel.ResumeLayout(False)
        Me.AddressPanel.PerformLayout()
        Me.BottomPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents DevicesListView As System.Windows.Forms.ListView
    Friend WithEvents DevicesImageList As System.Windows.Forms.ImageList
    Friend WithEvents AddressPanel As System.Windows.Forms.Panel
    Friend WithEvents AddressLabel As System.Windows.Forms.Label
    Friend WithEvents AddressTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AddAddressBtn As System.Windows.Forms.Button
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents SearchBtn As System.Windows.Forms.Button
    Friend WithEvents OKBtn As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
End Class
