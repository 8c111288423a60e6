Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EtkPrintDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EtkPrintDialog))
        Me.CopiesLabel = New System.Windows.Forms.Label()
        Me.CopiesNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.DlgOkButton = New System.Windows.Forms.Button()
        Me.DlgCancelButton = New System.Windows.Forms.Button()
        Me.PrinterSettingsButton = New System.Windows.Forms.Button()
        Me.PageSetupDialog = New System.Windows.Forms.PageSetupDialog()
        Me.PrintDocument = New System.Drawing.Printing.PrintDocument()
        Me.PrintPreviewDialog = New System.Windows.Forms.PrintPreviewDialog()
        Me.PrintPreviewButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PrintDialog = New System.Windows.Forms.PrintDialog()
        Me.EtkSel = New ZENMEFEN.WinForms.EtkSelector()
        Me.NFogliCompletiLabel = New System.Windows.Forms.Label()
        CType(Me.CopiesNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CopiesLabel
        '
        Me.CopiesLabel.AutoSize = True
        Me.CopiesLabel.Location = New System.Drawing.Point(12, 9)
        Me.CopiesLabel.Name = "CopiesLabel"
        Me.CopiesLabel.Size = New System.Drawing.Size(135, 13)
        Me.CopiesLabel.TabIndex = 1
        Me.CopiesLabel.Text = "N. copie per ogni etichetta:"
        '
        'CopiesNumericUpDown
        '
        Me.CopiesNumericUpDown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CopiesNumericUpDown.Location = New System.Drawing.Point(170, 7)
        Me.CopiesNumericUpDown.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.CopiesNumericUpDown.Name = "CopiesNumericUpDown"
        Me.CopiesNumericUpDown.Size = New System.Drawing.Size(108, 20)
        Me.CopiesNumericUpDown.TabIndex = 2
        Me.CopiesNumericUpDown.ThousandsSeparator = True
        Me.CopiesNumericUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'DlgOkButton
        '
        Me.DlgOkButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DlgOkButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DlgOkButton.Image = Global.ZENMEFEN.WinForms.My.Resources.Resources.Print32
        Me.DlgOkButton.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.DlgOkButton.Location = New System.Drawing.Point(96, 428)
        Me.DlgOkButton.Name = "DlgOkButton"
        Me.DlgOkButton.Size = New System.Drawing.Size(182, 57)
        Me.DlgOkButton.TabIndex = 3
        Me.DlgOkButton.Text = "Stampa..."
        Me.DlgOkButton.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.DlgOkButton.UseVisualStyleBackColor = True
        '
        'DlgCancelButton
        '
        Me.DlgCancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DlgCancelButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DlgCancelButton.Image = Global.ZENMEFEN.WinForms.My.Resources.Resources.Cancel32
        Me.DlgCancelButton.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.DlgCancelButton.Location = New System.Drawing.Point(15, 428)
        Me.DlgCancelButton.Name = "DlgCancelButton"
        Me.DlgCancelButton.Size = New System.Drawing.Size(75, 57)
        Me.DlgCancelButton.TabIndex = 4
        Me.DlgCancelButton.Text = "Annulla"
        Me.DlgCancelButton.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.DlgCancelButton.UseVisualStyleBackColor = True
        '
        'PrinterSettingsButton
        '
        Me.PrinterSettingsButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrinterSettingsButton.Location = New System.Drawing.Point(15, 33)
        Me.PrinterSettingsButton.Name = "PrinterSettingsButton"
        Me.PrinterSettingsButton.Size = New System.Drawing.Size(263, 28)
        Me.PrinterSettingsButton.TabIndex = 5
        Me.PrinterSettingsButton.Text = "Impostazioni stampante..."
        Me.PrinterSettingsButton.UseVisualStyleBackColor = True
        '
        'PageSetupDialog
        '
        Me.PageSetupDialog.AllowMargins = False
        Me.PageSetupDialog.AllowOrientation = False
        Me.PageSetupDialog.AllowPaper = False
        Me.PageSetupDialog.Document = Me.PrintDocument
        '
        'PrintDocument
        '
        Me.PrintDocument.DocumentName = "Etichette"
        '
        'PrintPreviewDialog
        '
        Me.PrintPreviewDialog.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog.Document = Me.PrintDocument
        Me.PrintPreviewDialog.Enabled = True
        Me.PrintPreviewDialog.Icon = CType(resources.GetObject("PrintPreviewDialog.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog.Name = "PrintPreviewDialog"
        Me.PrintPreviewDialog.UseAntiAlias = True
        Me.PrintPreviewDialog.Visible = False
        '
        'PrintPreviewButton
        '
        Me.PrintPreviewButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrintPreviewButton.Location = New System.Drawing.Point(96, 399)
        Me.PrintPreviewButton.Name = "PrintPreviewButton"
        Me.PrintPreviewButton.Size = New System.Drawing.Size(182, 23)
        Me.PrintPreviewButton.TabIndex = 6
        Me.PrintPreviewButton.Text = "Anteprima di stampa..."
        Me.PrintPreviewButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(12, 72)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(266, 16)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Selezionare le etichette disponibili nella prima pagina:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PrintDialog
        '
        Me.PrintDialog.AllowPrintToFile = False
        Me.PrintDialog.Document = Me.PrintDocument
        Me.PrintDialog.UseEXDialog = True
        '
        'EtkSel
        '
        Me.EtkSel.AllSelected = False
        Me.EtkSel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EtkSel.EtkColor = System.Drawing.Color.LightSteelBlue
        Me.EtkSel.EtkSelectedColor = System.Drawing.Color.White
        Me.EtkSel.Location = New System.Drawing.Point(15, 117)
        Me.EtkSel.Name = "EtkSel"
        Me.EtkSel.Size = New System.Drawing.Size(263, 276)
        Me.EtkSel.TabIndex = 0
        '
        'NFogliCompletiLabel
        '
        Me.NFogliCompletiLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NFogliCompletiLabel.ForeColor = System.Drawing.Color.Blue
        Me.NFogliCompletiLabel.Location = New System.Drawing.Point(12, 88)
        Me.NFogliCompletiLabel.Name = "NFogliCompletiLabel"
        Me.NFogliCompletiLabel.Size = New System.Drawing.Size(266, 16)
        Me.NFogliCompletiLabel.TabIndex = 8
        Me.NFogliCompletiLabel.Tag = "Fogli completi necessari oltre al primo: {0}"
        Me.NFogliCompletiLabel.Text = "Fogli completi necessari oltre al primo: 0"
        Me.NFogliCompletiLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'EtkPrintDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(290, 497)
        Me.Controls.Add(Me.NFogliCompletiLabel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PrintPreviewButton)
        Me.Controls.Add(Me.PrinterSettingsButton)
        Me.Controls.Add(Me.DlgCancelButton)
        Me.Controls.Add(Me.DlgOkButton)
        Me.Controls.Add(Me.CopiesNumericUpDown)
        Me.Controls.Add(Me.CopiesLabel)
        Me.Controls.Add(Me.EtkSel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(306, 239)
        Me.Name = "EtkPrintDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Stampa etichette"
        CType(Me.CopiesNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents EtkSel As ZENMEFEN.WinForms.EtkSelector
    Friend WithEvents CopiesLabel As System.Windows.Forms.Label
    Friend WithEvents DlgOkButton As System.Windows.Forms.Button
    Friend WithEvents DlgCancelButton As System.Windows.Forms.Button
    Friend WithEvents PrinterSettingsButton As System.Windows.Forms.Button
    Friend WithEvents PageSetupDialog As System.Windows.Forms.PageSetupDialog
    Friend WithEvents PrintDocument As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintPreviewButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PrintDialog As System.Windows.Forms.PrintDialog
    Public WithEvents CopiesNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents NFogliCompletiLabel As Label
End Class
End Namespace
