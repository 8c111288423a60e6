<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PanelBase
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
        Me.TitlePanel = New System.Windows.Forms.Panel()
        Me.CloseLabel = New System.Windows.Forms.Label()
        Me.PanelTitleLabel = New System.Windows.Forms.Label()
        Me.TitlePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TitlePanel
        '
        Me.TitlePanel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.TitlePanel.Controls.Add(Me.CloseLabel)
        Me.TitlePanel.Controls.Add(Me.PanelTitleLabel)
        Me.TitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitlePanel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.TitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.TitlePanel.Name = "TitlePanel"
        Me.TitlePanel.Size = New System.Drawing.Size(388, 24)
        Me.TitlePanel.TabIndex = 0
        '
        'CloseLabel
        '
        Me.CloseLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseLabel.Image = My.Resources.Resources.Close15
        Me.CloseLabel.Location = New System.Drawing.Point(371, 0)
        Me.CloseLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.CloseLabel.Name = "CloseLabel"
        Me.CloseLabel.Size = New System.Drawing.Size(17, 24)
        Me.CloseLabel.TabIndex = 1
        '
        'PanelTitleLabel
        '
        Me.PanelTitleLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelTitleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelTitleLabel.Location = New System.Drawing.Point(0, 0)
        Me.PanelTitleLabel.Name = "PanelTitleLabel"
        Me.PanelTitleLabel.Size = New System.Drawing.Size(388, 24)
        Me.PanelTitleLabel.TabIndex = 0
        Me.PanelTitleLabel.Text = "Pannello"
        Me.PanelTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TitlePanel)
        Me.Name = "PanelBase"
        Me.Size = New System.Drawing.Size(388, 296)
        Me.TitlePanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TitlePanel As System.Windows.Forms.Panel
    Friend WithEvents PanelTitleLabel As System.Windows.Forms.Label
    Friend WithEvents CloseLabel As System.Windows.Forms.Label

End Class
