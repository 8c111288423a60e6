<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WorkcodesPanel
    Inherits ZENMEFEN.PELLERIACom.PanelBase

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WorkcodesPanel))
        Me.PanelToolStrip = New System.Windows.Forms.ToolStrip
        Me.ExportToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.WKAddToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.WKEditToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.WKRemoveToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.ShowToolStripComboBox = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.UpdateDevicesToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ReceiveFromDeviceToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.WorkcodesListView = New System.Windows.Forms.ListView
        Me.CodeColumnHeader = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.DescriptionColumnHeader = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.WKContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AggiungiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ModificaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.EliminaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.AttivaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DisattivaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PanelToolStrip.SuspendLayout()
        Me.WKContextMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelToolStrip
        '
        resources.ApplyResources(Me.PanelToolStrip, "PanelToolStrip")
        Me.PanelToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExportToolStripButton, Me.ToolStripSeparator4, Me.WKAddToolStripButton, Me.WKEditToolStripButton, Me.ToolStripSeparator1, Me.WKRemoveToolStripButton, Me.ToolStripSeparator2, Me.ToolStripLabel1, Me.ShowToolStripComboBox, Me.ToolStripSeparator3, Me.UpdateDevicesToolStripButton, Me.ReceiveFromDeviceToolStripButton})
        Me.PanelToolStrip.Name = "PanelToolStrip"
        '
        'ExportToolStripButton
        '
        resources.ApplyResources(Me.ExportToolStripButton, "ExportToolStripButton")
        Me.ExportToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExportToolStripButton.Image = My.Resources.Resources.Excel32
        Me.ExportToolStripButton.Name = "ExportToolStripButton"
        '
        'ToolStripSeparator4
        '
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        '
        'WKAddToolStripButton
        '
        resources.ApplyResources(Me.WKAddToolStripButton, "WKAddToolStripButton")
        Me.WKAddToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.WKAddToolStripButton.Image = My.Resources.Resources.Add32
        Me.WKAddToolStripButton.Name = "WKAddToolStripButton"
        '
        'WKEditToolStripButton
        '
        resources.ApplyResources(Me.WKEditToolStripButton, "WKEditToolStripButton")
        Me.WKEditToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.WKEditToolStripButton.Image = My.Resources.Resources.Edit32
        Me.WKEditToolStripButton.Name = "WKEditToolStripButton"
        '
        'ToolStripSeparator1
        '
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'WKRemoveToolStripButton
        '
        resources.ApplyResources(Me.WKRemoveToolStripButton, "WKRemoveToolStripButton")
        Me.WKRemoveToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.WKRemoveToolStripButton.Image = My.Resources.Resources.Remove32
        Me.WKRemoveToolStripButton.Name = "WKRemoveToolStripButton"
        '
        'ToolStripSeparator2
        '
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'ToolStripLabel1
        '
        resources.ApplyResources(Me.ToolStripLabel1, "ToolStripLabel1")
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        '
        'ShowToolStripComboBox
        '
        resources.ApplyResources(Me.ShowToolStripComboBox, "ShowToolStripComboBox")
        Me.ShowToolStripComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ShowToolStripComboBox.Items.AddRange(New Object() {resources.GetString("ShowToolStripComboBox.Items"), resources.GetString("ShowToolStripComboBox.Items1"), resources.GetString("ShowToolStripComboBox.Items2")})
        Me.ShowToolStripComboBox.Name = "ShowToolStripComboBox"
        '
        'ToolStripSeparator3
        '
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        '
        'UpdateDevicesToolStripButton
        '
        resources.ApplyResources(Me.UpdateDevicesToolStripButton, "UpdateDevicesToolStripButton")
        Me.UpdateDevicesToolStripButton.Image = My.Resources.Resources.ArrowUp32
        Me.UpdateDevicesToolStripButton.Name = "UpdateDevicesToolStripButton"
        '
        'ReceiveFromDeviceToolStripButton
        '
        resources.ApplyResources(Me.ReceiveFromDeviceToolStripButton, "ReceiveFromDeviceToolStripButton")
        Me.ReceiveFromDeviceToolStripButton.Image = My.Resources.Resources.ArrowDown32
        Me.ReceiveFromDeviceToolStripButton.Name = "ReceiveFromDeviceToolStripButton"
        '
        'WorkcodesListView
        '
        resources.ApplyResources(Me.WorkcodesListView, "WorkcodesListView")
        Me.WorkcodesListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CodeColumnHeader, Me.DescriptionColumnHeader})
        Me.WorkcodesListView.ContextMenuStrip = Me.WKContextMenuStrip
        Me.WorkcodesListView.FullRowSelect = True
        Me.WorkcodesListView.GridLines = True
        Me.WorkcodesListView.HideSelection = False
        Me.WorkcodesListView.Name = "WorkcodesListView"
        Me.WorkcodesListView.UseCompatibleStateImageBehavior = False
        Me.WorkcodesListView.View = System.Windows.Forms.View.Details
        '
        'CodeColumnHeader
        '
        resources.ApplyResources(Me.CodeColumnHeader, "CodeColumnHeader")
        '
        'DescriptionColumnHeader
        '
        resources.ApplyResources(Me.DescriptionColumnHeader, "DescriptionColumnHeader")
        '
        'WKContextMenuStrip
        '
        resources.ApplyResources(Me.WKContextMenuStrip, "WKContextMenuStrip")
        Me.WKContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AggiungiToolStripMenuItem, Me.ModificaToolStripMenuItem, Me.ToolStripMenuItem1, Me.EliminaToolStripMenuItem, Me.ToolStripMenuItem2, Me.AttivaToolStripMenuItem, Me.DisattivaToolStripMenuItem})
        Me.WKContextMenuStrip.Name = "WKContextMenuStrip"
        '
        'AggiungiToolStripMenuItem
        '
        resources.ApplyResources(Me.AggiungiToolStripMenuItem, "AggiungiToolStripMenuItem")
        Me.AggiungiToolStripMenuItem.Image = My.Resources.Resources.Add16
        Me.AggiungiToolStripMenuItem.Name = "AggiungiToolStripMenuItem"
        '
        'ModificaToolStripMenuItem
        '
        resources.ApplyResources(Me.ModificaToolStripMenuItem, "ModificaToolStripMenuItem")
        Me.ModificaToolStripMenuItem.Image = My.Resources.Resources.Edit16
        Me.ModificaToolStripMenuItem.Name = "ModificaToolStripMenuItem"
        '
        'ToolStripMenuItem1
        '
        resources.ApplyResources(Me.ToolStripMenuItem1, "ToolStripMenuItem1")
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        '
        'EliminaToolStripMenuItem
        '
        resources.ApplyResources(Me.EliminaToolStripMenuItem, "EliminaToolStripMenuItem")
        Me.EliminaToolStripMenuItem.Image = My.Resources.Resources.Remove16
        Me.EliminaToolStripMenuItem.Name = "EliminaToolStripMenuItem"
        '
        'ToolStripMenuItem2
        '
        resources.ApplyResources(Me.ToolStripMenuItem2, "ToolStripMenuItem2")
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        '
        'AttivaToolStripMenuItem
        '
        resources.ApplyResources(Me.AttivaToolStripMenuItem, "AttivaToolStripMenuItem")
        Me.AttivaToolStripMenuItem.Image = My.Resources.Resources.GreenLight16
        Me.AttivaToolStripMenuItem.Name = "AttivaToolStripMenuItem"
        '
        'DisattivaToolStripMenuItem
        '
        resources.ApplyResources(Me.DisattivaToolStripMenuItem, "DisattivaToolStripMenuItem")
        Me.DisattivaToolStripMenuItem.Image = My.Resources.Resources.RedLight16
        Me.DisattivaToolStripMenuItem.Name = "DisattivaToolStripMenuItem"
        '
        'WorkcodesPanel
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.WorkcodesListView)
        Me.Controls.Add(Me.PanelToolStrip)
        Me.MainToolstripButtonName = "WorkcodesToolStripButton"
        Me.Name = "WorkcodesPanel"
        Me.Controls.SetChildIndex(Me.PanelToolStrip, 0)
        Me.Controls.SetChildIndex(Me.WorkcodesListView, 0)
        Me.PanelToolStrip.ResumeLayout(False)
        Me.PanelToolStrip.PerformLayout()
        Me.WKContextMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PanelToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents ExportToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents WKAddToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents WKEditToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents WKRemoveToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UpdateDevicesToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ReceiveFromDeviceToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents WorkcodesListView As System.Windows.Forms.ListView
    Friend WithEvents CodeColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents DescriptionColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents WKContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AggiungiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModificaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EliminaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ShowToolStripComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AttivaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DisattivaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
