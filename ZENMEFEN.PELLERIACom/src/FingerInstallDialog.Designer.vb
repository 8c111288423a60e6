<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FingerInstallDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FingerInstallDialog))
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.ErrorDetailsButton = New System.Windows.Forms.Button()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.ProceduraRichTextBox = New System.Windows.Forms.RichTextBox()
        Me.LeftImageLabel = New System.Windows.Forms.Label()
        Me.BottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.ErrorDetailsButton)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(0, 229)
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.Size = New System.Drawing.Size(538, 38)
        Me.BottomPanel.TabIndex = 0
        '
        'ErrorDetailsButton
        '
        Me.ErrorDetailsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ErrorDetailsButton.Location = New System.Drawing.Point(397, 3)
        Me.ErrorDetailsButton.Name = "ErrorDetailsButton"
        Me.ErrorDetailsButton.Size = New System.Drawing.Size(129, 23)
        Me.ErrorDetailsButton.TabIndex = 0
        Me.ErrorDetailsButton.Text = "Dettagli errore..."
        Me.ErrorDetailsButton.UseVisualStyleBackColor = True
        '
        'TitleLabel
        '
        Me.TitleLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitleLabel.Location = New System.Drawing.Point(128, 0)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Padding = New System.Windows.Forms.Padding(0, 10, 0, 10)
        Me.TitleLabel.Size = New System.Drawing.Size(410, 52)
        Me.TitleLabel.TabIndex = 2
        Me.TitleLabel.Text = "Non sono stati installati i driver del lettore di impronte USB. Seguire la seguen" & _
            "te procedura per effettuare l'installazione."
        '
        'ProceduraRichTextBox
        '
        Me.ProceduraRichTextBox.AcceptsTab = True
        Me.ProceduraRichTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.ProceduraRichTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ProceduraRichTextBox.BulletIndent = 5
        Me.ProceduraRichTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProceduraRichTextBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ProceduraRichTextBox.Location = New System.Drawing.Point(128, 52)
        Me.ProceduraRichTextBox.Name = "ProceduraRichTextBox"
        Me.ProceduraRichTextBox.ReadOnly = True
        Me.ProceduraRichTextBox.Size = New System.Drawing.Size(410, 177)
        Me.ProceduraRichTextBox.TabIndex = 3
        Me.ProceduraRichTextBox.Text = ""
        '
        'LeftImageLabel
        '
        Me.LeftImageLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.LeftImageLabel.Image = My.Resources.Resources.Software128
        Me.LeftImageLabel.Location = New System.Drawing.Point(0, 0)
        Me.LeftImageLabel.Name = "LeftImageLabel"
        Me.LeftImageLabel.Size = New System.Drawing.Size(128, 229)
        Me.LeftImageLabel.TabIndex = 1
        '
        'FingerInstallDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(538, 267)
        Me.Controls.Add(Me.ProceduraRichTextBox)
        Me.Controls.Add(Me.TitleLabel)
        Me.Controls.Add(Me.LeftImageLabel)
        Me.Controls.Add(Me.BottomPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(447, 217)
        Me.Name = "FingerInstallDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Installazione driver lettore impronte USB"
        Me.BottomPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents ErrorDetailsButton As System.Windows.Forms.Button
    Friend WithEvents LeftImageLabel As System.Windows.Forms.Label
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents ProceduraRichTextBox As System.Windows.Forms.RichTextBox
End Class
