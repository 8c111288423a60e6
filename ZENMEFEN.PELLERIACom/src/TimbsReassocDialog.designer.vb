<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TimbsReassocDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TimbsReassocDialog))
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.RecoverButton = New System.Windows.Forms.Button()
        Me.MainListView = New System.Windows.Forms.ListView()
        Me.CodeColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.NumColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.PeriodColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ListViewContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopiaCodiceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TopLabel = New System.Windows.Forms.Label()
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.RecoverBackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.NoTimbsLabel = New System.Windows.Forms.Label()
        Me.BottomPanel.SuspendLayout()
        Me.ListViewContextMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.RecoverButton)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(0, 311)
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.Size = New System.Drawing.Size(629, 58)
        Me.BottomPanel.TabIndex = 0
        '
        'RecoverButton
        '
        Me.RecoverButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RecoverButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RecoverButton.Image = My.Resources.Spunta16
        Me.RecoverButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.RecoverButton.Location = New System.Drawing.Point(251, 6)
        Me.RecoverButton.Name = "RecoverButton"
        Me.RecoverButton.Size = New System.Drawing.Size(366, 40)
        Me.RecoverButton.TabIndex = 0
        Me.RecoverButton.Text = "Tenta recupero di tutte le timbrature"
        Me.RecoverButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.RecoverButton.UseVisualStyleBackColor = True
        '
        'MainListView
        '
        Me.MainListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CodeColumnHeader, Me.NumColumnHeader, Me.PeriodColumnHeader})
        Me.MainListView.ContextMenuStrip = Me.ListViewContextMenuStrip
        Me.MainListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainListView.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainListView.FullRowSelect = True
        Me.MainListView.GridLines = True
        Me.MainListView.Location = New System.Drawing.Point(0, 71)
        Me.MainListView.Name = "MainListView"
        Me.MainListView.Size = New System.Drawing.Size(629, 217)
        Me.MainListView.TabIndex = 1
        Me.MainListView.UseCompatibleStateImageBehavior = False
        Me.MainListView.View = System.Windows.Forms.View.Details
        '
        'CodeColumnHeader
        '
        Me.CodeColumnHeader.Text = "Codice"
        Me.CodeColumnHeader.Width = 135
        '
        'NumColumnHeader
        '
        Me.NumColumnHeader.Text = "Timbrature"
        Me.NumColumnHeader.Width = 131
        '
        'PeriodColumnHeader
        '
        Me.PeriodColumnHeader.Text = "Periodo"
        Me.PeriodColumnHeader.Width = 274
        '
        'ListViewContextMenuStrip
        '
        Me.ListViewContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopiaCodiceToolStripMenuItem})
        Me.ListViewContextMenuStrip.Name = "ListViewContextMenuStrip"
        Me.ListViewContextMenuStrip.Size = New System.Drawing.Size(144, 26)
        '
        'CopiaCodiceToolStripMenuItem
        '
        Me.CopiaCodiceToolStripMenuItem.Name = "CopiaCodiceToolStripMenuItem"
        Me.CopiaCodiceToolStripMenuItem.Size = New System.Drawing.Size(143, 22)
        Me.CopiaCodiceToolStripMenuItem.Text = "&Copia codice"
        '
        'TopLabel
        '
        Me.TopLabel.BackColor = System.Drawing.SystemColors.Info
        Me.TopLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopLabel.ForeColor = System.Drawing.SystemColors.InfoText
        Me.TopLabel.Location = New System.Drawing.Point(0, 0)
        Me.TopLabel.Name = "TopLabel"
        Me.TopLabel.Size = New System.Drawing.Size(629, 48)
        Me.TopLabel.TabIndex = 2
        Me.TopLabel.Text = resources.GetString("TopLabel.Text")
        '
        'ProgressBar
        '
        Me.ProgressBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ProgressBar.Location = New System.Drawing.Point(0, 288)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(629, 23)
        Me.ProgressBar.TabIndex = 3
        Me.ProgressBar.Visible = False
        '
        'RecoverBackgroundWorker
        '
        Me.RecoverBackgroundWorker.WorkerReportsProgress = True
        Me.RecoverBackgroundWorker.WorkerSupportsCancellation = True
        '
        'NoTimbsLabel
        '
        Me.NoTimbsLabel.BackColor = System.Drawing.Color.Lime
        Me.NoTimbsLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.NoTimbsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NoTimbsLabel.ForeColor = System.Drawing.Color.Black
        Me.NoTimbsLabel.Location = New System.Drawing.Point(0, 48)
        Me.NoTimbsLabel.Name = "NoTimbsLabel"
        Me.NoTimbsLabel.Size = New System.Drawing.Size(629, 23)
        Me.NoTimbsLabel.TabIndex = 4
        Me.NoTimbsLabel.Text = "Nessuna timbratura non associata!"
        Me.NoTimbsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.NoTimbsLabel.Visible = False
        '
        'TimbsReassocDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(629, 369)
        Me.Controls.Add(Me.MainListView)
        Me.Controls.Add(Me.NoTimbsLabel)
        Me.Controls.Add(Me.TopLabel)
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.BottomPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "TimbsReassocDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Timbrature orfane"
        Me.BottomPanel.ResumeLayout(False)
        Me.ListViewContextMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents MainListView As System.Windows.Forms.ListView
    Friend WithEvents CodeColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents NumColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents PeriodColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents RecoverButton As System.Windows.Forms.Button
    Friend WithEvents TopLabel As System.Windows.Forms.Label
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents RecoverBackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents NoTimbsLabel As System.Windows.Forms.Label
    Friend WithEvents ListViewContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopiaCodiceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
