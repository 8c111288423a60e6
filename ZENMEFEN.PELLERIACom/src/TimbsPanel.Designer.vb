<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TimbsPanel
    Inherits PanelBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TimbsPanel))
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip()
        Me.DateTitleToolStripLabel = New System.Windows.Forms.ToolStripLabel()
        Me.DateFromToolStripTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me.DateFromSelectToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.DateToToolStripTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me.DateToSelectToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.UserTitleToolStripLabel = New System.Windows.Forms.ToolStripLabel()
        Me.UserToolStripComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.DeviceTitleToolStripLabel = New System.Windows.Forms.ToolStripLabel()
        Me.DeviceToolStripComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.BatchTitleToolStripLabel = New System.Windows.Forms.ToolStripLabel()
        Me.BatchToolStripTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me.BatchBrowseToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExportedTitleToolStripLabel = New System.Windows.Forms.ToolStripLabel()
        Me.ExportedToolStripComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.TimbsListView = New System.Windows.Forms.ListView()
        Me.DateTimeColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.UserCodeColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.UserColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.FunctionColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ODLColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DeviceColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SourceColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DownloadBatchColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TimbsContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ImpostaDaEsportareToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImpostaDaNonEsportareToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.SelezionaTuttoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeselezionaTuttoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimbsImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.CalendarPanel = New System.Windows.Forms.Panel()
        Me.CalendarCancelButton = New System.Windows.Forms.Button()
        Me.MonthCalendar = New System.Windows.Forms.MonthCalendar()
        Me.FilterTimer = New System.Windows.Forms.Timer(Me.components)
        Me.CommandsToolStrip = New System.Windows.Forms.ToolStrip()
        Me.ExcelExportToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExportToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.TimbsReassocToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.CSVSaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.MainToolStrip.SuspendLayout()
        Me.TimbsContextMenuStrip.SuspendLayout()
        Me.CalendarPanel.SuspendLayout()
        Me.CommandsToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainToolStrip
        '
        resources.ApplyResources(Me.MainToolStrip, "MainToolStrip")
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DateTitleToolStripLabel, Me.DateFromToolStripTextBox, Me.DateFromSelectToolStripButton, Me.ToolStripLabel2, Me.DateToToolStripTextBox, Me.DateToSelectToolStripButton, Me.ToolStripSeparator1, Me.UserTitleToolStripLabel, Me.UserToolStripComboBox, Me.ToolStripSeparator2, Me.DeviceTitleToolStripLabel, Me.DeviceToolStripComboBox, Me.ToolStripSeparator3, Me.BatchTitleToolStripLabel, Me.BatchToolStripTextBox, Me.BatchBrowseToolStripButton, Me.ToolStripSeparator4, Me.ExportedTitleToolStripLabel, Me.ExportedToolStripComboBox})
        Me.MainToolStrip.Name = "MainToolStrip"
        '
        'DateTitleToolStripLabel
        '
        resources.ApplyResources(Me.DateTitleToolStripLabel, "DateTitleToolStripLabel")
        Me.DateTitleToolStripLabel.Name = "DateTitleToolStripLabel"
        '
        'DateFromToolStripTextBox
        '
        resources.ApplyResources(Me.DateFromToolStripTextBox, "DateFromToolStripTextBox")
        Me.DateFromToolStripTextBox.Name = "DateFromToolStripTextBox"
        Me.DateFromToolStripTextBox.TextBox.MinimumSize = New System.Drawing.Size(90, 0)
        '
        'DateFromSelectToolStripButton
        '
        resources.ApplyResources(Me.DateFromSelectToolStripButton, "DateFromSelectToolStripButton")
        Me.DateFromSelectToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DateFromSelectToolStripButton.Image = My.Resources.Resources.Calendar32
        Me.DateFromSelectToolStripButton.Name = "DateFromSelectToolStripButton"
        '
        'ToolStripLabel2
        '
        resources.ApplyResources(Me.ToolStripLabel2, "ToolStripLabel2")
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        '
        'DateToToolStripTextBox
        '
        resources.ApplyResources(Me.DateToToolStripTextBox, "DateToToolStripTextBox")
        Me.DateToToolStripTextBox.Name = "DateToToolStripTextBox"
        Me.DateToToolStripTextBox.TextBox.MinimumSize = New System.Drawing.Size(90, 0)
        '
        'DateToSelectToolStripButton
        '
        resources.ApplyResources(Me.DateToSelectToolStripButton, "DateToSelectToolStripButton")
        Me.DateToSelectToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DateToSelectToolStripButton.Image = My.Resources.Resources.Calendar32
        Me.DateToSelectToolStripButton.Name = "DateToSelectToolStripButton"
        '
        'ToolStripSeparator1
        '
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'UserTitleToolStripLabel
        '
        resources.ApplyResources(Me.UserTitleToolStripLabel, "UserTitleToolStripLabel")
        Me.UserTitleToolStripLabel.Name = "UserTitleToolStripLabel"
        '
        'UserToolStripComboBox
        '
        resources.ApplyResources(Me.UserToolStripComboBox, "UserToolStripComboBox")
        Me.UserToolStripComboBox.DropDownHeight = 200
        Me.UserToolStripComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UserToolStripComboBox.DropDownWidth = 250
        Me.UserToolStripComboBox.Name = "UserToolStripComboBox"
        '
        'ToolStripSeparator2
        '
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'DeviceTitleToolStripLabel
        '
        resources.ApplyResources(Me.DeviceTitleToolStripLabel, "DeviceTitleToolStripLabel")
        Me.DeviceTitleToolStripLabel.Name = "DeviceTitleToolStripLabel"
        '
        'DeviceToolStripComboBox
        '
        resources.ApplyResources(Me.DeviceToolStripComboBox, "DeviceToolStripComboBox")
        Me.DeviceToolStripComboBox.DropDownHeight = 200
        Me.DeviceToolStripComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DeviceToolStripComboBox.DropDownWidth = 250
        Me.DeviceToolStripComboBox.Name = "DeviceToolStripComboBox"
        '
        'ToolStripSeparator3
        '
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        '
        'BatchTitleToolStripLabel
        '
        resources.ApplyResources(Me.BatchTitleToolStripLabel, "BatchTitleToolStripLabel")
        Me.BatchTitleToolStripLabel.Name = "BatchTitleToolStripLabel"
        '
        'BatchToolStripTextBox
        '
        resources.ApplyResources(Me.BatchToolStripTextBox, "BatchToolStripTextBox")
        Me.BatchToolStripTextBox.Name = "BatchToolStripTextBox"
        Me.BatchToolStripTextBox.ReadOnly = True
        Me.BatchToolStripTextBox.TextBox.MinimumSize = New System.Drawing.Size(120, 0)
        '
        'BatchBrowseToolStripButton
        '
        resources.ApplyResources(Me.BatchBrowseToolStripButton, "BatchBrowseToolStripButton")
        Me.BatchBrowseToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BatchBrowseToolStripButton.Image = My.Resources.Resources.OpenFolder32
        Me.BatchBrowseToolStripButton.Name = "BatchBrowseToolStripButton"
        '
        'ToolStripSeparator4
        '
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        '
        'ExportedTitleToolStripLabel
        '
        resources.ApplyResources(Me.ExportedTitleToolStripLabel, "ExportedTitleToolStripLabel")
        Me.ExportedTitleToolStripLabel.Name = "ExportedTitleToolStripLabel"
        '
        'ExportedToolStripComboBox
        '
        resources.ApplyResources(Me.ExportedToolStripComboBox, "ExportedToolStripComboBox")
        Me.ExportedToolStripComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ExportedToolStripComboBox.Items.AddRange(New Object() {resources.GetString("ExportedToolStripComboBox.Items"), resources.GetString("ExportedToolStripComboBox.Items1"), resources.GetString("ExportedToolStripComboBox.Items2")})
        Me.ExportedToolStripComboBox.Name = "ExportedToolStripComboBox"
        '
        'TimbsListView
        '
        resources.ApplyResources(Me.TimbsListView, "TimbsListView")
        Me.TimbsListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.DateTimeColumnHeader, Me.UserCodeColumnHeader, Me.UserColumnHeader, Me.FunctionColumnHeader, Me.ODLColumnHeader, Me.DeviceColumnHeader, Me.SourceColumnHeader, Me.DownloadBatchColumnHeader})
        Me.TimbsListView.ContextMenuStrip = Me.TimbsContextMenuStrip
        Me.TimbsListView.FullRowSelect = True
        Me.TimbsListView.GridLines = True
        Me.TimbsListView.HideSelection = False
        Me.TimbsListView.Name = "TimbsListView"
        Me.TimbsListView.SmallImageList = Me.TimbsImageList
        Me.TimbsListView.UseCompatibleStateImageBehavior = False
        Me.TimbsListView.View = System.Windows.Forms.View.Details
        Me.TimbsListView.VirtualMode = True
        '
        'DateTimeColumnHeader
        '
        Me.DateTimeColumnHeader.Tag = "DateTime"
        resources.ApplyResources(Me.DateTimeColumnHeader, "DateTimeColumnHeader")
        '
        'UserCodeColumnHeader
        '
        Me.UserCodeColumnHeader.Tag = "UserTableCode, DateTime"
        resources.ApplyResources(Me.UserCodeColumnHeader, "UserCodeColumnHeader")
        '
        'UserColumnHeader
        '
        Me.UserColumnHeader.Tag = "UserName, DateTime"
        resources.ApplyResources(Me.UserColumnHeader, "UserColumnHeader")
        '
        'FunctionColumnHeader
        '
        Me.FunctionColumnHeader.Tag = "FunctionKey, DateTime, UserName"
        resources.ApplyResources(Me.FunctionColumnHeader, "FunctionColumnHeader")
        '
        'ODLColumnHeader
        '
        resources.ApplyResources(Me.ODLColumnHeader, "ODLColumnHeader")
        '
        'DeviceColumnHeader
        '
        Me.DeviceColumnHeader.Tag = "DeviceName, DateTime"
        resources.ApplyResources(Me.DeviceColumnHeader, "DeviceColumnHeader")
        '
        'SourceColumnHeader
        '
        Me.SourceColumnHeader.Tag = "Source, DateTime"
        resources.ApplyResources(Me.SourceColumnHeader, "SourceColumnHeader")
        '
        'DownloadBatchColumnHeader
        '
        Me.DownloadBatchColumnHeader.Tag = "DownloadBatchID, DateTime"
        resources.ApplyResources(Me.DownloadBatchColumnHeader, "DownloadBatchColumnHeader")
        '
        'TimbsContextMenuStrip
        '
        resources.ApplyResources(Me.TimbsContextMenuStrip, "TimbsContextMenuStrip")
        Me.TimbsContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImpostaDaEsportareToolStripMenuItem, Me.ImpostaDaNonEsportareToolStripMenuItem, Me.ToolStripSeparator5, Me.SelezionaTuttoToolStripMenuItem, Me.DeselezionaTuttoToolStripMenuItem})
        Me.TimbsContextMenuStrip.Name = "TimbsContextMenuStrip"
        '
        'ImpostaDaEsportareToolStripMenuItem
        '
        resources.ApplyResources(Me.ImpostaDaEsportareToolStripMenuItem, "ImpostaDaEsportareToolStripMenuItem")
        Me.ImpostaDaEsportareToolStripMenuItem.Image = My.Resources.Resources.RedLight16
        Me.ImpostaDaEsportareToolStripMenuItem.Name = "ImpostaDaEsportareToolStripMenuItem"
        Me.ImpostaDaEsportareToolStripMenuItem.Tag = "False"
        '
        'ImpostaDaNonEsportareToolStripMenuItem
        '
        resources.ApplyResources(Me.ImpostaDaNonEsportareToolStripMenuItem, "ImpostaDaNonEsportareToolStripMenuItem")
        Me.ImpostaDaNonEsportareToolStripMenuItem.Image = My.Resources.Resources.GreenLight16
        Me.ImpostaDaNonEsportareToolStripMenuItem.Name = "ImpostaDaNonEsportareToolStripMenuItem"
        Me.ImpostaDaNonEsportareToolStripMenuItem.Tag = "True"
        '
        'ToolStripSeparator5
        '
        resources.ApplyResources(Me.ToolStripSeparator5, "ToolStripSeparator5")
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        '
        'SelezionaTuttoToolStripMenuItem
        '
        resources.ApplyResources(Me.SelezionaTuttoToolStripMenuItem, "SelezionaTuttoToolStripMenuItem")
        Me.SelezionaTuttoToolStripMenuItem.Name = "SelezionaTuttoToolStripMenuItem"
        '
        'DeselezionaTuttoToolStripMenuItem
        '
        resources.ApplyResources(Me.DeselezionaTuttoToolStripMenuItem, "DeselezionaTuttoToolStripMenuItem")
        Me.DeselezionaTuttoToolStripMenuItem.Name = "DeselezionaTuttoToolStripMenuItem"
        '
        'TimbsImageList
        '
        Me.TimbsImageList.ImageStream = CType(resources.GetObject("TimbsImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TimbsImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.TimbsImageList.Images.SetKeyName(0, "Keyboard")
        Me.TimbsImageList.Images.SetKeyName(1, "Fingerprint")
        Me.TimbsImageList.Images.SetKeyName(2, "RFID")
        Me.TimbsImageList.Images.SetKeyName(3, "Badge")
        Me.TimbsImageList.Images.SetKeyName(4, "Web")
        Me.TimbsImageList.Images.SetKeyName(5, "Unknown")
        Me.TimbsImageList.Images.SetKeyName(6, "Hand")
        '
        'CalendarPanel
        '
        resources.ApplyResources(Me.CalendarPanel, "CalendarPanel")
        Me.CalendarPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CalendarPanel.Controls.Add(Me.CalendarCancelButton)
        Me.CalendarPanel.Controls.Add(Me.MonthCalendar)
        Me.CalendarPanel.Name = "CalendarPanel"
        '
        'CalendarCancelButton
        '
        resources.ApplyResources(Me.CalendarCancelButton, "CalendarCancelButton")
        Me.CalendarCancelButton.Image = My.Resources.Resources.Cancel16
        Me.CalendarCancelButton.Name = "CalendarCancelButton"
        Me.CalendarCancelButton.UseVisualStyleBackColor = True
        '
        'MonthCalendar
        '
        resources.ApplyResources(Me.MonthCalendar, "MonthCalendar")
        Me.MonthCalendar.Name = "MonthCalendar"
        '
        'FilterTimer
        '
        Me.FilterTimer.Interval = 2000
        '
        'CommandsToolStrip
        '
        resources.ApplyResources(Me.CommandsToolStrip, "CommandsToolStrip")
        Me.CommandsToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExcelExportToolStripButton, Me.ToolStripSeparator6, Me.ExportToolStripButton, Me.ToolStripSeparator7, Me.TimbsReassocToolStripButton})
        Me.CommandsToolStrip.Name = "CommandsToolStrip"
        '
        'ExcelExportToolStripButton
        '
        resources.ApplyResources(Me.ExcelExportToolStripButton, "ExcelExportToolStripButton")
        Me.ExcelExportToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExcelExportToolStripButton.Image = My.Resources.Resources.Excel32
        Me.ExcelExportToolStripButton.Name = "ExcelExportToolStripButton"
        '
        'ToolStripSeparator6
        '
        resources.ApplyResources(Me.ToolStripSeparator6, "ToolStripSeparator6")
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        '
        'ExportToolStripButton
        '
        resources.ApplyResources(Me.ExportToolStripButton, "ExportToolStripButton")
        Me.ExportToolStripButton.Image = My.Resources.Resources.ArrowUp32
        Me.ExportToolStripButton.Name = "ExportToolStripButton"
        '
        'ToolStripSeparator7
        '
        resources.ApplyResources(Me.ToolStripSeparator7, "ToolStripSeparator7")
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        '
        'TimbsReassocToolStripButton
        '
        resources.ApplyResources(Me.TimbsReassocToolStripButton, "TimbsReassocToolStripButton")
        Me.TimbsReassocToolStripButton.Image = My.Resources.Resources.Exclamation32
        Me.TimbsReassocToolStripButton.Name = "TimbsReassocToolStripButton"
        '
        'CSVSaveFileDialog
        '
        Me.CSVSaveFileDialog.DefaultExt = "csv"
        resources.ApplyResources(Me.CSVSaveFileDialog, "CSVSaveFileDialog")
        '
        'TimbsPanel
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CalendarPanel)
        Me.Controls.Add(Me.TimbsListView)
        Me.Controls.Add(Me.CommandsToolStrip)
        Me.Controls.Add(Me.MainToolStrip)
        Me.MainToolstripButtonName = "TimbsToolStripButton"
        Me.Name = "TimbsPanel"
        Me.Controls.SetChildIndex(Me.MainToolStrip, 0)
        Me.Controls.SetChildIndex(Me.CommandsToolStrip, 0)
        Me.Controls.SetChildIndex(Me.TimbsListView, 0)
        Me.Controls.SetChildIndex(Me.CalendarPanel, 0)
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.TimbsContextMenuStrip.ResumeLayout(False)
        Me.CalendarPanel.ResumeLayout(False)
        Me.CommandsToolStrip.ResumeLayout(False)
        Me.CommandsToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MainToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents TimbsListView As System.Windows.Forms.ListView
    Friend WithEvents DateTimeColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents UserColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents FunctionColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents DeviceColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents SourceColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents DownloadBatchColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents TimbsImageList As System.Windows.Forms.ImageList
    Friend WithEvents DateTitleToolStripLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents DateFromToolStripTextBox As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents DateFromSelectToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents DateToToolStripTextBox As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents DateToSelectToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UserTitleToolStripLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents UserToolStripComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DeviceTitleToolStripLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents DeviceToolStripComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BatchTitleToolStripLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents BatchToolStripTextBox As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents BatchBrowseToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CalendarPanel As System.Windows.Forms.Panel
    Friend WithEvents CalendarCancelButton As System.Windows.Forms.Button
    Friend WithEvents MonthCalendar As System.Windows.Forms.MonthCalendar
    Friend WithEvents FilterTimer As System.Windows.Forms.Timer
    Friend WithEvents ExportedToolStripComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExportedTitleToolStripLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TimbsContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ImpostaDaEsportareToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImpostaDaNonEsportareToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CommandsToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents ExportToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SelezionaTuttoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeselezionaTuttoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExcelExportToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CSVSaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UserCodeColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TimbsReassocToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ODLColumnHeader As ColumnHeader
End Class
