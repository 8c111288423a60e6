<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class _TouchMessageBox2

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
    'Può essere modificata mediante l'utilizzo di Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TextLabel = New System.Windows.Forms.Label()
        Me.IconPictureBox = New System.Windows.Forms.PictureBox()
        Me.TextPanel = New System.Windows.Forms.Panel()
        CType(Me.IconPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TextPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextLabel
        '
        Me.TextLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextLabel.Location = New System.Drawing.Point(0, 0)
        Me.TextLabel.Name = "TextLabel"
        Me.TextLabel.Size = New System.Drawing.Size(402, 81)
        Me.TextLabel.TabIndex = 3
        '
        'IconPictureBox
        '
        Me.IconPictureBox.Location = New System.Drawing.Point(5, 5)
        Me.IconPictureBox.Name = "IconPictureBox"
        Me.IconPictureBox.Size = New System.Drawing.Size(99, 141)
        Me.IconPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.IconPictureBox.TabIndex = 2
        Me.IconPictureBox.TabStop = False
        '
        'TextPanel
        '
        Me.TextPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextPanel.BackColor = System.Drawing.SystemColors.Control
        Me.TextPanel.Controls.Add(Me.TextLabel)
        Me.TextPanel.Location = New System.Drawing.Point(108, 5)
        Me.TextPanel.Name = "TextPanel"
        Me.TextPanel.Size = New System.Drawing.Size(402, 141)
        Me.TextPanel.TabIndex = 8
        '
        '_TouchMessageBox2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(515, 241)
        Me.Controls.Add(Me.TextPanel)
        Me.Controls.Add(Me.IconPictureBox)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "_TouchMessageBox2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "MessageBox2"
        Me.TitleAlignment = System.Drawing.StringAlignment.Center
        Me.TopMost = True
        CType(Me.IconPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TextPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents IconPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents TextLabel As System.Windows.Forms.Label
    Friend WithEvents TextPanel As System.Windows.Forms.Panel

End Class
