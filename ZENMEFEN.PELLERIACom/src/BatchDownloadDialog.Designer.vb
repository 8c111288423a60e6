<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BatchDownloadDialog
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
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BatchDownloadDialog))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.NoSelectionButton = New System.Windows.Forms.Button()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.OKBtn = New System.Windows.Forms.Button()
        Me.DownloadBatchesListView = New System.Windows.Forms.ListView()
        Me.IDColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DateTimeColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.OKDevicesColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.KODevicesColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TimbCountColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DescrColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ModeColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.NoSelectionButton)
        Me.Panel1.Controls.Add(Me.CancelBtn)
        Me.Panel1.Controls.Add(Me.OKBtn)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 347)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(863, 58)
        Me.Panel1.TabIndex = 1
        '
        'NoSelectionButton
        '
        Me.NoSelectionButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NoSelectionButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.NoSelectionButton.Image = My.Resources.Resources.NoAction24
        Me.NoSelectionButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.NoSelectionButton.Location = New System.Drawing.Point(499, 4)
        Me.NoSelectionButton.Margin = New System.Windows.Forms.Padding(2)
        Me.NoSelectionButton.Name = "NoSelectionButton"
        Me.NoSelectionButton.Size = New System.Drawing.Size(116, 43)
        Me.NoSelectionButton.TabIndex = 2
        Me.NoSelectionButton.Text = "nessuno"
        Me.NoSelectionButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.NoSelectionButton.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Image = My.Resources.Resources.Cancel24
        Me.CancelBtn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CancelBtn.Location = New System.Drawing.Point(739, 4)
        Me.CancelBtn.Margin = New System.Windows.Forms.Padding(2)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(116, 43)
        Me.CancelBtn.TabIndex = 1
        Me.CancelBtn.Text = "Annulla"
        Me.CancelBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'OKBtn
        '
        Me.OKBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKBtn.Enabled = False
        Me.OKBtn.Image = My.Resources.Resources.Spunta24
        Me.OKBtn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.OKBtn.Location = New System.Drawing.Point(619, 4)
        Me.OKBtn.Margin = New System.Windows.Forms.Padding(2)
        Me.OKBtn.Name = "OKBtn"
        Me.OKBtn.Size = New System.Drawing.Size(116, 43)
        Me.OKBtn.TabIndex = 0
        Me.OKBtn.Text = "OK"
        Me.OKBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.OKBtn.UseVisualStyleBackColor = True
        '
        'DownloadBatchesListView
        '
        Me.DownloadBatchesListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.IDColumnHeader, Me.DateTimeColumnHeader, Me.OKDevicesColumnHeader, Me.KODevicesColumnHeader, Me.TimbCountColumnHeader, Me.DescrColumnHeader, Me.ModeColumnHeader})
        Me.DownloadBatchesListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DownloadBatchesListView.FullRowSelect = True
        Me.DownloadBatchesListView.GridLines = True
        Me.DownloadBatchesListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.DownloadBatchesListView.Location = New System.Drawing.Point(0, 0)
        Me.DownloadBatchesListView.Margin = New System.Windows.Forms.Padding(2)
        Me.DownloadBatchesListView.Name = "DownloadBatchesListView"
        Me.DownloadBatchesListView.Size = New System.Drawing.Size(863, 347)
        Me.DownloadBatchesListView.TabIndex = 2
        Me.DownloadBatchesListView.UseCompatibleStateImageBehavior = False
        Me.DownloadBatchesListView.View = System.Windows.Forms.View.Details
        Me.DownloadBatchesListView.VirtualMode = True
        '
        'IDColumnHeader
        '
        Me.IDColumnHeader.Text = "ID"
        Me.IDColumnHeader.Width = 55
        '
        'DateTimeColumnHeader
        '
        Me.DateTimeColumnHeader.Text = "Data/ora"
        Me.DateTimeColumnHeader.Width = 189
        '
        'OKDevicesColumnHeader
        '
        Me.OKDevicesColumnHeader.Text = "Term OK"
        Me.OKDevicesColumnHeader.Width = 183
        '
        'KODevicesColumnHeader
        '
        Me.KODevicesColumnHeader.Text = "Term ERR"
        Me.KODevicesColumnHeader.Width = 112
        '
        'TimbCountColumnHeader
        '
        Me.TimbCountColumnHeader.Text = "Timbrature"
        Me.TimbCountColumnHeader.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TimbCountColumnHeader.Width = 66
        '
        'DescrColumnHeader
        '
        Me.DescrColumnHeader.Text = "Descrizione"
        Me.DescrColumnHeader.Width = 298
        '
        'ModeColumnHeader
        '
        Me.ModeColumnHeader.Text = "Modalità"
        Me.ModeColumnHeader.Width = 129
        '
        'BatchDownloadDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(863, 405)
        Me.Controls.Add(Me.DownloadBatchesListView)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BatchDownloadDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Selezione batch"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As Panel
    Friend WithEvents CancelBtn As Button
    Friend WithEvents OKBtn As Button
    Friend WithEvents DownloadBatchesListView As ListView
    Friend WithEvents IDColumnHeader As ColumnHeader
    Friend WithEvents DateTimeColumnHeader As ColumnHeader
    Friend WithEvents OKDevicesColumnHeader As ColumnHeader
    Friend WithEvents KODevicesColumnHeader As ColumnHeader
    Friend WithEvents TimbCountColumnHeader As ColumnHeader
    Friend WithEvents ModeColumnHeader As ColumnHeader
    Friend WithEvents NoSelectionButton As Button
    Friend WithEvents DescrColumnHeader As ColumnHeader
End Class
