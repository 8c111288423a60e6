<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DayTimbsEditControl
    Inherits System.Windows.Forms.UserControl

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DayTimbsEditControl))
        Me.WeekDayLabel = New System.Windows.Forms.Label()
        Me.AddTimbButton = New System.Windows.Forms.Button()
        Me.DayDateLabel = New System.Windows.Forms.Label()
        Me.TotHoursLabel = New System.Windows.Forms.Label()
        Me.RipristinaGiornoTimbButton = New System.Windows.Forms.Button()
        Me.TimbContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EliminaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RipristinaOriginaleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImpostaTerminaleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ControlContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AggiungiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RipristinaGiornataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimbContextMenu.SuspendLayout()
        Me.ControlContextMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'WeekDayLabel
        '
        Me.WeekDayLabel.BackColor = System.Drawing.Color.Transparent
        Me.WeekDayLabel.ForeColor = System.Drawing.SystemColors.Highlight
        Me.WeekDayLabel.Location = New System.Drawing.Point(3, 7)
        Me.WeekDayLabel.Name = "WeekDayLabel"
        Me.WeekDayLabel.Size = New System.Drawing.Size(56, 18)
        Me.WeekDayLabel.TabIndex = 0
        Me.WeekDayLabel.Text = "Lunedi"
        '
        'AddTimbButton
        '
        Me.AddTimbButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddTimbButton.Image = Global.ZENMEFEN.PELLERIACom.My.Resources.Resources.Add16
        Me.AddTimbButton.Location = New System.Drawing.Point(420, 2)
        Me.AddTimbButton.Name = "AddTimbButton"
        Me.AddTimbButton.Size = New System.Drawing.Size(23, 23)
        Me.AddTimbButton.TabIndex = 2
        Me.AddTimbButton.UseVisualStyleBackColor = True
        '
        'DayDateLabel
        '
        Me.DayDateLabel.BackColor = System.Drawing.Color.Transparent
        Me.DayDateLabel.Location = New System.Drawing.Point(65, 7)
        Me.DayDateLabel.Name = "DayDateLabel"
        Me.DayDateLabel.Size = New System.Drawing.Size(75, 18)
        Me.DayDateLabel.TabIndex = 3
        Me.DayDateLabel.Text = "20/03/2014"
        '
        'TotHoursLabel
        '
        Me.TotHoursLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TotHoursLabel.BackColor = System.Drawing.Color.Transparent
        Me.TotHoursLabel.Location = New System.Drawing.Point(449, 7)
        Me.TotHoursLabel.Name = "TotHoursLabel"
        Me.TotHoursLabel.Size = New System.Drawing.Size(39, 18)
        Me.TotHoursLabel.TabIndex = 4
        Me.TotHoursLabel.Text = "00:00"
        '
        'RipristinaGiornoTimbButton
        '
        Me.RipristinaGiornoTimbButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RipristinaGiornoTimbButton.Image = CType(resources.GetObject("RipristinaGiornoTimbButton.Image"), System.Drawing.Image)
        Me.RipristinaGiornoTimbButton.Location = New System.Drawing.Point(391, 2)
        Me.RipristinaGiornoTimbButton.Name = "RipristinaGiornoTimbButton"
        Me.RipristinaGiornoTimbButton.Size = New System.Drawing.Size(23, 23)
        Me.RipristinaGiornoTimbButton.TabIndex = 5
        Me.RipristinaGiornoTimbButton.UseVisualStyleBackColor = True
        '
        'TimbContextMenu
        '
        Me.TimbContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EliminaToolStripMenuItem, Me.RipristinaOriginaleToolStripMenuItem, Me.ImpostaTerminaleToolStripMenuItem})
        Me.TimbContextMenu.Name = "TimbContextMenu"
        Me.TimbContextMenu.Size = New System.Drawing.Size(173, 92)
        '
        'EliminaToolStripMenuItem
        '
        Me.EliminaToolStripMenuItem.Image = Global.ZENMEFEN.PELLERIACom.My.Resources.Resources.Remove16
        Me.EliminaToolStripMenuItem.Name = "EliminaToolStripMenuItem"
        Me.EliminaToolStripMenuItem.Size = New System.Drawing.Size(172, 22)
        Me.EliminaToolStripMenuItem.Text = "&Elimina"
        '
        'RipristinaOriginaleToolStripMenuItem
        '
        Me.RipristinaOriginaleToolStripMenuItem.Image = Global.ZENMEFEN.PELLERIACom.My.Resources.Resources.Undo16
        Me.RipristinaOriginaleToolStripMenuItem.Name = "RipristinaOriginaleToolStripMenuItem"
        Me.RipristinaOriginaleToolStripMenuItem.Size = New System.Drawing.Size(172, 22)
        Me.RipristinaOriginaleToolStripMenuItem.Text = "&Ripristina originale"
        '
        'ImpostaTerminaleToolStripMenuItem
        '
        Me.ImpostaTerminaleToolStripMenuItem.Image = Global.ZENMEFEN.PELLERIACom.My.Resources.Resources.Edit16
        Me.ImpostaTerminaleToolStripMenuItem.Name = "ImpostaTerminaleToolStripMenuItem"
        Me.ImpostaTerminaleToolStripMenuItem.Size = New System.Drawing.Size(172, 22)
        Me.ImpostaTerminaleToolStripMenuItem.Text = "&Imposta terminale"
        '
        'ControlContextMenuStrip
        '
        Me.ControlContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AggiungiToolStripMenuItem, Me.RipristinaGiornataToolStripMenuItem})
        Me.ControlContextMenuStrip.Name = "ControlContextMenuStrip"
        Me.ControlContextMenuStrip.Size = New System.Drawing.Size(171, 48)
        '
        'AggiungiToolStripMenuItem
        '
        Me.AggiungiToolStripMenuItem.Image = Global.ZENMEFEN.PELLERIACom.My.Resources.Resources.Add16
        Me.AggiungiToolStripMenuItem.Name = "AggiungiToolStripMenuItem"
        Me.AggiungiToolStripMenuItem.Size = New System.Drawing.Size(170, 22)
        Me.AggiungiToolStripMenuItem.Text = "&Aggiungi..."
        '
        'RipristinaGiornataToolStripMenuItem
        '
        Me.RipristinaGiornataToolStripMenuItem.Image = Global.ZENMEFEN.PELLERIACom.My.Resources.Resources.Undo16
        Me.RipristinaGiornataToolStripMenuItem.Name = "RipristinaGiornataToolStripMenuItem"
        Me.RipristinaGiornataToolStripMenuItem.Size = New System.Drawing.Size(170, 22)
        Me.RipristinaGiornataToolStripMenuItem.Text = "&Ripristina giornata"
        '
        'DayTimbsEditControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ContextMenuStrip = Me.ControlContextMenuStrip
        Me.Controls.Add(Me.RipristinaGiornoTimbButton)
        Me.Controls.Add(Me.TotHoursLabel)
        Me.Controls.Add(Me.DayDateLabel)
        Me.Controls.Add(Me.AddTimbButton)
        Me.Controls.Add(Me.WeekDayLabel)
        Me.DoubleBuffered = True
        Me.Name = "DayTimbsEditControl"
        Me.Size = New System.Drawing.Size(491, 26)
        Me.TimbContextMenu.ResumeLayout(False)
        Me.ControlContextMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WeekDayLabel As System.Windows.Forms.Label
    Friend WithEvents AddTimbButton As System.Windows.Forms.Button
    Friend WithEvents DayDateLabel As System.Windows.Forms.Label
    Friend WithEvents TotHoursLabel As System.Windows.Forms.Label
    Friend WithEvents RipristinaGiornoTimbButton As System.Windows.Forms.Button
    Friend WithEvents TimbContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EliminaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RipristinaOriginaleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ControlContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AggiungiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RipristinaGiornataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImpostaTerminaleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
