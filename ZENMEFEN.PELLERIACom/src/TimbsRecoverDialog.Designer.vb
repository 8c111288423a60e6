<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TimbsRecoverDialog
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TimbsRecoverDialog))
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.OKBtn = New System.Windows.Forms.Button()
        Me.SelectionPanel = New System.Windows.Forms.Panel()
        Me.ReadingLabel = New System.Windows.Forms.Label()
        Me.BatchesListView = New System.Windows.Forms.ListView()
        Me.RXDateTimeColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.TermColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.TimbCountColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.DateTimeIntervalColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.BatchesContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SelezionatuttoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeselezionaTuttoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SelezionaDaQuiInSuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelezionaDaQuiInGiuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.DeselezionaDaQuiInSuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeselezionaDaQuiInGiuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.SegnaElementiSelezionatiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TogliSegnoAgliElementiSelezionatiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.RecoverPanel = New System.Windows.Forms.Panel()
        Me.RecoveringLabel = New System.Windows.Forms.Label()
        Me.RecoverProgressBar = New System.Windows.Forms.ProgressBar()
        Me.ReadBackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.RecoverBackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.BottomPanel.SuspendLayout()
        Me.SelectionPanel.SuspendLayout()
        Me.BatchesContextMenuStrip.SuspendLayout()
        Me.RecoverPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BottomPanel
        '
        resources.ApplyResources(Me.BottomPanel, "BottomPanel")
        Me.BottomPanel.Controls.Add(Me.CancelBtn)
        Me.BottomPanel.Controls.Add(Me.OKBtn)
        Me.BottomPanel.Name = "BottomPanel"
        '
        'CancelBtn
        '
        resources.ApplyResources(Me.CancelBtn, "CancelBtn")
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Image = My.Resources.Cancel24
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'OKBtn
        '
        resources.ApplyResources(Me.OKBtn, "OKBtn")
        Me.OKBtn.Image = My.Resources.Spunta24
        Me.OKBtn.Name = "OKBtn"
        Me.OKBtn.UseVisualStyleBackColor = True
        '
        'SelectionPanel
        '
        resources.ApplyResources(Me.SelectionPanel, "SelectionPanel")
        Me.SelectionPanel.Controls.Add(Me.ReadingLabel)
        Me.SelectionPanel.Controls.Add(Me.BatchesListView)
        Me.SelectionPanel.Controls.Add(Me.TitleLabel)
        Me.SelectionPanel.Name = "SelectionPanel"
        '
        'ReadingLabel
        '
        resources.ApplyResources(Me.ReadingLabel, "ReadingLabel")
        Me.ReadingLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ReadingLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ReadingLabel.Image = My.Resources.Gears24
        Me.ReadingLabel.Name = "ReadingLabel"
        '
        'BatchesListView
        '
        resources.ApplyResources(Me.BatchesListView, "BatchesListView")
        Me.BatchesListView.CheckBoxes = True
        Me.BatchesListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.RXDateTimeColumnHeader, Me.TermColumnHeader, Me.TimbCountColumnHeader, Me.DateTimeIntervalColumnHeader})
        Me.BatchesListView.ContextMenuStrip = Me.BatchesContextMenuStrip
        Me.BatchesListView.FullRowSelect = True
        Me.BatchesListView.GridLines = True
        Me.BatchesListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.BatchesListView.HideSelection = False
        Me.BatchesListView.Name = "BatchesListView"
        Me.BatchesListView.UseCompatibleStateImageBehavior = False
        Me.BatchesListView.View = System.Windows.Forms.View.Details
        '
        'RXDateTimeColumnHeader
        '
        resources.ApplyResources(Me.RXDateTimeColumnHeader, "RXDateTimeColumnHeader")
        '
        'TermColumnHeader
        '
        resources.ApplyResources(Me.TermColumnHeader, "TermColumnHeader")
        '
        'TimbCountColumnHeader
        '
        resources.ApplyResources(Me.TimbCountColumnHeader, "TimbCountColumnHeader")
        '
        'DateTimeIntervalColumnHeader
        '
        resources.ApplyResources(Me.DateTimeIntervalColumnHeader, "DateTimeIntervalColumnHeader")
        '
        'BatchesContextMenuStrip
        '
        resources.ApplyResources(Me.BatchesContextMenuStrip, "BatchesContextMenuStrip")
        Me.BatchesContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelezionatuttoToolStripMenuItem, Me.DeselezionaTuttoToolStripMenuItem, Me.ToolStripMenuItem1, Me.SelezionaDaQuiInSuToolStripMenuItem, Me.SelezionaDaQuiInGiuToolStripMenuItem, Me.ToolStripMenuItem2, Me.DeselezionaDaQuiInSuToolStripMenuItem, Me.DeselezionaDaQuiInGiuToolStripMenuItem, Me.ToolStripMenuItem3, Me.SegnaElementiSelezionatiToolStripMenuItem, Me.TogliSegnoAgliElementiSelezionatiToolStripMenuItem})
        Me.BatchesContextMenuStrip.Name = "BatchesContextMenuStrip"
        '
        'SelezionatuttoToolStripMenuItem
        '
        resources.ApplyResources(Me.SelezionatuttoToolStripMenuItem, "SelezionatuttoToolStripMenuItem")
        Me.SelezionatuttoToolStripMenuItem.Name = "SelezionatuttoToolStripMenuItem"
        '
        'DeselezionaTuttoToolStripMenuItem
        '
        resources.ApplyResources(Me.DeselezionaTuttoToolStripMenuItem, "DeselezionaTuttoToolStripMenuItem")
        Me.DeselezionaTuttoToolStripMenuItem.Name = "DeselezionaTuttoToolStripMenuItem"
        '
        'ToolStripMenuItem1
        '
        resources.ApplyResources(Me.ToolStripMenuItem1, "ToolStripMenuItem1")
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        '
        'SelezionaDaQuiInSuToolStripMenuItem
        '
        resources.ApplyResources(Me.SelezionaDaQuiInSuToolStripMenuItem, "SelezionaDaQuiInSuToolStripMenuItem")
        Me.SelezionaDaQuiInSuToolStripMenuItem.Name = "SelezionaDaQuiInSuToolStripMenuItem"
        '
        'SelezionaDaQuiInGiuToolStripMenuItem
        '
        resources.ApplyResources(Me.SelezionaDaQuiInGiuToolStripMenuItem, "SelezionaDaQuiInGiuToolStripMenuItem")
        Me.SelezionaDaQuiInGiuToolStripMenuItem.Name = "SelezionaDaQuiInGiuToolStripMenuItem"
        '
        'ToolStripMenuItem2
        '
        resources.ApplyResources(Me.ToolStripMenuItem2, "ToolStripMenuItem2")
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        '
        'DeselezionaDaQuiInSuToolStripMenuItem
        '
        resources.ApplyResources(Me.DeselezionaDaQuiInSuToolStripMenuItem, "DeselezionaDaQuiInSuToolStripMenuItem")
        Me.DeselezionaDaQuiInSuToolStripMenuItem.Name = "DeselezionaDaQuiInSuToolStripMenuItem"
        '
        'DeselezionaDaQuiInGiuToolStripMenuItem
        '
        resources.ApplyResources(Me.DeselezionaDaQuiInGiuToolStripMenuItem, "DeselezionaDaQuiInGiuToolStripMenuItem")
        Me.DeselezionaDaQuiInGiuToolStripMenuItem.Name = "DeselezionaDaQuiInGiuToolStripMenuItem"
        '
        'ToolStripMenuItem3
        '
        resources.ApplyResources(Me.ToolStripMenuItem3, "ToolStripMenuItem3")
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        '
        'SegnaElementiSelezionatiToolStripMenuItem
        '
        resources.ApplyResources(Me.SegnaElementiSelezionatiToolStripMenuItem, "SegnaElementiSelezionatiToolStripMenuItem")
        Me.SegnaElementiSelezionatiToolStripMenuItem.Name = "SegnaElementiSelezionatiToolStripMenuItem"
        '
        'TogliSegnoAgliElementiSelezionatiToolStripMenuItem
        '
        resources.ApplyResources(Me.TogliSegnoAgliElementiSelezionatiToolStripMenuItem, "TogliSegnoAgliElementiSelezionatiToolStripMenuItem")
        Me.TogliSegnoAgliElementiSelezionatiToolStripMenuItem.Name = "TogliSegnoAgliElementiSelezionatiToolStripMenuItem"
        '
        'TitleLabel
        '
        resources.ApplyResources(Me.TitleLabel, "TitleLabel")
        Me.TitleLabel.Name = "TitleLabel"
        '
        'RecoverPanel
        '
        resources.ApplyResources(Me.RecoverPanel, "RecoverPanel")
        Me.RecoverPanel.Controls.Add(Me.RecoveringLabel)
        Me.RecoverPanel.Controls.Add(Me.RecoverProgressBar)
        Me.RecoverPanel.Name = "RecoverPanel"
        '
        'RecoveringLabel
        '
        resources.ApplyResources(Me.RecoveringLabel, "RecoveringLabel")
        Me.RecoveringLabel.Name = "RecoveringLabel"
        '
        'RecoverProgressBar
        '
        resources.ApplyResources(Me.RecoverProgressBar, "RecoverProgressBar")
        Me.RecoverProgressBar.Name = "RecoverProgressBar"
        '
        'RecoverBackgroundWorker
        '
        Me.RecoverBackgroundWorker.WorkerReportsProgress = True
        Me.RecoverBackgroundWorker.WorkerSupportsCancellation = True
        '
        'TimbsRecoverDialog
        '
        Me.AcceptButton = Me.OKBtn
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBtn
        Me.ControlBox = False
        Me.Controls.Add(Me.SelectionPanel)
        Me.Controls.Add(Me.BottomPanel)
        Me.Controls.Add(Me.RecoverPanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TimbsRecoverDialog"
        Me.BottomPanel.ResumeLayout(False)
        Me.SelectionPanel.ResumeLayout(False)
        Me.BatchesContextMenuStrip.ResumeLayout(False)
        Me.RecoverPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BottomPanel As Windows.Forms.Panel
    Friend WithEvents CancelBtn As Windows.Forms.Button
    Friend WithEvents OKBtn As Windows.Forms.Button
    Friend WithEvents SelectionPanel As Windows.Forms.Panel
    Friend WithEvents ReadingLabel As Windows.Forms.Label
    Friend WithEvents RecoverPanel As Windows.Forms.Panel
    Friend WithEvents BatchesListView As Windows.Forms.ListView
    Friend WithEvents RXDateTimeColumnHeader As Windows.Forms.ColumnHeader
    Friend WithEvents TermColumnHeader As Windows.Forms.ColumnHeader
    Friend WithEvents DateTimeIntervalColumnHeader As Windows.Forms.ColumnHeader
    Friend WithEvents TitleLabel As Windows.Forms.Label
    Friend WithEvents ReadBackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents TimbCountColumnHeader As Windows.Forms.ColumnHeader
    Friend WithEvents RecoverBackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents RecoveringLabel As System.Windows.Forms.Label
    Friend WithEvents RecoverProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents BatchesContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SelezionatuttoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeselezionaTuttoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SelezionaDaQuiInSuToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelezionaDaQuiInGiuToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DeselezionaDaQuiInSuToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeselezionaDaQuiInGiuToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SegnaElementiSelezionatiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TogliSegnoAgliElementiSelezionatiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
