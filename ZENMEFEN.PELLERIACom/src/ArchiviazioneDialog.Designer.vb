<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ArchiviazioneDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ArchiviazioneDialog))
        Me.MainTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.ArchivesPanel = New System.Windows.Forms.Panel()
        Me.ArchiveListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ArchiveContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EliminaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RipristinaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ArchiveListViewImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.DBImportButton = New System.Windows.Forms.Button()
        Me.ArchiveLabel = New System.Windows.Forms.Label()
        Me.DBPanel = New System.Windows.Forms.Panel()
        Me.DBListView = New System.Windows.Forms.ListView()
        Me.MonthColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TimbsCountColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DBContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ArchiviaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DBExportButton = New System.Windows.Forms.Button()
        Me.DBTitleLabel = New System.Windows.Forms.Label()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MainTableLayoutPanel.SuspendLayout()
        Me.ArchivesPanel.SuspendLayout()
        Me.ArchiveContextMenuStrip.SuspendLayout()
        Me.DBPanel.SuspendLayout()
        Me.DBContextMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainTableLayoutPanel
        '
        Me.MainTableLayoutPanel.ColumnCount = 2
        Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.MainTableLayoutPanel.Controls.Add(Me.ArchivesPanel, 1, 0)
        Me.MainTableLayoutPanel.Controls.Add(Me.DBPanel, 0, 0)
        Me.MainTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainTableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainTableLayoutPanel.Name = "MainTableLayoutPanel"
        Me.MainTableLayoutPanel.RowCount = 1
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.MainTableLayoutPanel.Size = New System.Drawing.Size(721, 408)
        Me.MainTableLayoutPanel.TabIndex = 0
        '
        'ArchivesPanel
        '
        Me.ArchivesPanel.Controls.Add(Me.ArchiveListView)
        Me.ArchivesPanel.Controls.Add(Me.DBImportButton)
        Me.ArchivesPanel.Controls.Add(Me.ArchiveLabel)
        Me.ArchivesPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ArchivesPanel.Location = New System.Drawing.Point(363, 3)
        Me.ArchivesPanel.Name = "ArchivesPanel"
        Me.ArchivesPanel.Size = New System.Drawing.Size(355, 402)
        Me.ArchivesPanel.TabIndex = 1
        '
        'ArchiveListView
        '
        Me.ArchiveListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ArchiveListView.ContextMenuStrip = Me.ArchiveContextMenuStrip
        Me.ArchiveListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ArchiveListView.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ArchiveListView.FullRowSelect = True
        Me.ArchiveListView.GridLines = True
        Me.ArchiveListView.HideSelection = False
        Me.ArchiveListView.Location = New System.Drawing.Point(0, 23)
        Me.ArchiveListView.Name = "ArchiveListView"
        Me.ArchiveListView.Size = New System.Drawing.Size(355, 339)
        Me.ArchiveListView.SmallImageList = Me.ArchiveListViewImageList
        Me.ArchiveListView.TabIndex = 4
        Me.ArchiveListView.UseCompatibleStateImageBehavior = False
        Me.ArchiveListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Mese"
        Me.ColumnHeader1.Width = 193
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Timbrature"
        Me.ColumnHeader2.Width = 128
        '
        'ArchiveContextMenuStrip
        '
        Me.ArchiveContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EliminaToolStripMenuItem, Me.ToolStripMenuItem1, Me.RipristinaToolStripMenuItem})
        Me.ArchiveContextMenuStrip.Name = "ArchiveContextMenuStrip"
        Me.ArchiveContextMenuStrip.Size = New System.Drawing.Size(181, 76)
        '
        'EliminaToolStripMenuItem
        '
        Me.EliminaToolStripMenuItem.Image = My.Resources.Resources.Delete16
        Me.EliminaToolStripMenuItem.Name = "EliminaToolStripMenuItem"
        Me.EliminaToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.EliminaToolStripMenuItem.Text = "&Elimina"
        '
        'RipristinaToolStripMenuItem
        '
        Me.RipristinaToolStripMenuItem.Image = My.Resources.Resources.ArrowLeft16
        Me.RipristinaToolStripMenuItem.Name = "RipristinaToolStripMenuItem"
        Me.RipristinaToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.RipristinaToolStripMenuItem.Text = "&Ripristina"
        '
        'ArchiveListViewImageList
        '
        Me.ArchiveListViewImageList.ImageStream = CType(resources.GetObject("ArchiveListViewImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ArchiveListViewImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ArchiveListViewImageList.Images.SetKeyName(0, "Warning")
        Me.ArchiveListViewImageList.Images.SetKeyName(1, "File")
        Me.ArchiveListViewImageList.Images.SetKeyName(2, "DB")
        '
        'DBImportButton
        '
        Me.DBImportButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DBImportButton.Enabled = False
        Me.DBImportButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DBImportButton.Image = My.Resources.Resources.ArrowLeft16
        Me.DBImportButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.DBImportButton.Location = New System.Drawing.Point(0, 362)
        Me.DBImportButton.Name = "DBImportButton"
        Me.DBImportButton.Size = New System.Drawing.Size(355, 40)
        Me.DBImportButton.TabIndex = 3
        Me.DBImportButton.Text = "Ripristina"
        Me.DBImportButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.DBImportButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.DBImportButton.UseVisualStyleBackColor = True
        '
        'ArchiveLabel
        '
        Me.ArchiveLabel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.ArchiveLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ArchiveLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ArchiveLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.ArchiveLabel.Location = New System.Drawing.Point(0, 0)
        Me.ArchiveLabel.Name = "ArchiveLabel"
        Me.ArchiveLabel.Size = New System.Drawing.Size(355, 23)
        Me.ArchiveLabel.TabIndex = 1
        Me.ArchiveLabel.Text = "Timbrature archiviate"
        Me.ArchiveLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DBPanel
        '
        Me.DBPanel.Controls.Add(Me.DBListView)
        Me.DBPanel.Controls.Add(Me.DBExportButton)
        Me.DBPanel.Controls.Add(Me.DBTitleLabel)
        Me.DBPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DBPanel.Location = New System.Drawing.Point(3, 3)
        Me.DBPanel.Name = "DBPanel"
        Me.DBPanel.Size = New System.Drawing.Size(354, 402)
        Me.DBPanel.TabIndex = 0
        '
        'DBListView
        '
        Me.DBListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.MonthColumnHeader, Me.TimbsCountColumnHeader})
        Me.DBListView.ContextMenuStrip = Me.DBContextMenuStrip
        Me.DBListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DBListView.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DBListView.FullRowSelect = True
        Me.DBListView.GridLines = True
        Me.DBListView.HideSelection = False
        Me.DBListView.Location = New System.Drawing.Point(0, 23)
        Me.DBListView.Name = "DBListView"
        Me.DBListView.Size = New System.Drawing.Size(354, 339)
        Me.DBListView.SmallImageList = Me.ArchiveListViewImageList
        Me.DBListView.TabIndex = 1
        Me.DBListView.UseCompatibleStateImageBehavior = False
        Me.DBListView.View = System.Windows.Forms.View.Details
        '
        'MonthColumnHeader
        '
        Me.MonthColumnHeader.Text = "Mese"
        Me.MonthColumnHeader.Width = 183
        '
        'TimbsCountColumnHeader
        '
        Me.TimbsCountColumnHeader.Text = "Timbrature"
        Me.TimbsCountColumnHeader.Width = 137
        '
        'DBContextMenuStrip
        '
        Me.DBContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ArchiviaToolStripMenuItem})
        Me.DBContextMenuStrip.Name = "DBContextMenuStrip"
        Me.DBContextMenuStrip.Size = New System.Drawing.Size(118, 26)
        '
        'ArchiviaToolStripMenuItem
        '
        Me.ArchiviaToolStripMenuItem.Image = My.Resources.Resources.ArrowRight16
        Me.ArchiviaToolStripMenuItem.Name = "ArchiviaToolStripMenuItem"
        Me.ArchiviaToolStripMenuItem.Size = New System.Drawing.Size(117, 22)
        Me.ArchiviaToolStripMenuItem.Text = "&Archivia"
        '
        'DBExportButton
        '
        Me.DBExportButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DBExportButton.Enabled = False
        Me.DBExportButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DBExportButton.Image = My.Resources.Resources.ArrowRight16
        Me.DBExportButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.DBExportButton.Location = New System.Drawing.Point(0, 362)
        Me.DBExportButton.Name = "DBExportButton"
        Me.DBExportButton.Size = New System.Drawing.Size(354, 40)
        Me.DBExportButton.TabIndex = 2
        Me.DBExportButton.Text = "Archivia"
        Me.DBExportButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.DBExportButton.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.DBExportButton.UseVisualStyleBackColor = True
        '
        'DBTitleLabel
        '
        Me.DBTitleLabel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.DBTitleLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DBTitleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DBTitleLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.DBTitleLabel.Location = New System.Drawing.Point(0, 0)
        Me.DBTitleLabel.Name = "DBTitleLabel"
        Me.DBTitleLabel.Size = New System.Drawing.Size(354, 23)
        Me.DBTitleLabel.TabIndex = 0
        Me.DBTitleLabel.Text = "Timbrature nel database"
        Me.DBTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(177, 6)
        '
        'ArchiviazioneDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(721, 408)
        Me.Controls.Add(Me.MainTableLayoutPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ArchiviazioneDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Archiviazione storica"
        Me.MainTableLayoutPanel.ResumeLayout(False)
        Me.ArchivesPanel.ResumeLayout(False)
        Me.ArchiveContextMenuStrip.ResumeLayout(False)
        Me.DBPanel.ResumeLayout(False)
        Me.DBContextMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ArchivesPanel As System.Windows.Forms.Panel
    Friend WithEvents ArchiveLabel As System.Windows.Forms.Label
    Friend WithEvents DBPanel As System.Windows.Forms.Panel
    Friend WithEvents DBExportButton As System.Windows.Forms.Button
    Friend WithEvents DBListView As System.Windows.Forms.ListView
    Friend WithEvents DBTitleLabel As System.Windows.Forms.Label
    Friend WithEvents ArchiveListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents DBImportButton As System.Windows.Forms.Button
    Friend WithEvents MonthColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents TimbsCountColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents DBContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ArchiveContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ArchiviaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RipristinaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ArchiveListViewImageList As System.Windows.Forms.ImageList
    Friend WithEvents EliminaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
End Class
