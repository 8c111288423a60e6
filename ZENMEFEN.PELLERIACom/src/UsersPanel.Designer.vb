Imports ZENMEFEN.WinForms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UsersPanel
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
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UsersPanel))
    Me.UsersListView = New System.Windows.Forms.ListView()
    Me.CodeColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.SurnameColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.NameColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.RFIDColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.PasswordColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.TypeColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.FingerprintsColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.GroupColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.WebColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.UsersContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.NuovoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ModificaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ImpostaGruppoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.SetGroupNoneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
    Me.EliminaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
    Me.ImpronteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.MemorizzaDaLettoreUSBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.EliminaImpronteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.AttivaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.DisattivaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.UsersImageList = New System.Windows.Forms.ImageList(Me.components)
    Me.PanelToolStrip = New System.Windows.Forms.ToolStrip()
    Me.CSVExportToolStripButton = New System.Windows.Forms.ToolStripButton()
    Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
    Me.GroupsToolStripButton = New System.Windows.Forms.ToolStripButton()
    Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
    Me.UserAddToolStripButton = New System.Windows.Forms.ToolStripButton()
    Me.UserEditToolStripButton = New System.Windows.Forms.ToolStripButton()
    Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
    Me.UserRemoveToolStripButton = New System.Windows.Forms.ToolStripButton()
    Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
    Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
    Me.ShowToolStripComboBox = New System.Windows.Forms.ToolStripComboBox()
    Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
    Me.FilterToolStripTextBox = New System.Windows.Forms.ToolStripTextBox()
    Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
    Me.GroupsToolStripComboBox = New System.Windows.Forms.ToolStripComboBox()
    Me.FilterTimer = New System.Windows.Forms.Timer(Me.components)
    Me.CSVSaveFileDialog = New System.Windows.Forms.SaveFileDialog()
    Me.CommToolStrip = New System.Windows.Forms.ToolStrip()
    Me.ImportToolStripButton = New System.Windows.Forms.ToolStripButton()
    Me.UpdateDevicesToolStripButton = New System.Windows.Forms.ToolStripButton()
    Me.ReceiveUsersFromDeviceToolStripButton = New System.Windows.Forms.ToolStripButton()
    Me.CaricaSuPendriveToolStripButton = New System.Windows.Forms.ToolStripButton()
    Me.UsersContextMenuStrip.SuspendLayout()
    Me.PanelToolStrip.SuspendLayout()
    Me.CommToolStrip.SuspendLayout()
    Me.SuspendLayout()
    '
    'UsersListView
    '
    Me.UsersListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CodeColumnHeader, Me.SurnameColumnHeader, Me.NameColumnHeader, Me.RFIDColumnHeader, Me.PasswordColumnHeader, Me.TypeColumnHeader, Me.FingerprintsColumnHeader, Me.GroupColumnHeader, Me.WebColumnHeader})
    Me.UsersListView.ContextMenuStrip = Me.UsersContextMenuStrip
    resources.ApplyResources(Me.UsersListView, "UsersListView")
    Me.UsersListView.FullRowSelect = True
    Me.UsersListView.GridLines = True
    Me.UsersListView.HideSelection = False
    Me.UsersListView.Name = "UsersListView"
    Me.UsersListView.SmallImageList = Me.UsersImageList
    Me.UsersListView.UseCompatibleStateImageBehavior = False
    Me.UsersListView.View = System.Windows.Forms.View.Details
    '
    'CodeColumnHeader
    '
    resources.ApplyResources(Me.CodeColumnHeader, "CodeColumnHeader")
    '
    'SurnameColumnHeader
    '
    resources.ApplyResources(Me.SurnameColumnHeader, "SurnameColumnHeader")
    '
    'NameColumnHeader
    '
    resources.ApplyResources(Me.NameColumnHeader, "NameColumnHeader")
    '
    'RFIDColumnHeader
    '
    resources.ApplyResources(Me.RFIDColumnHeader, "RFIDColumnHeader")
    '
    'PasswordColumnHeader
    '
    resources.ApplyResources(Me.PasswordColumnHeader, "PasswordColumnHeader")
    '
    'TypeColumnHeader
    '
    resources.ApplyResources(Me.TypeColumnHeader, "TypeColumnHeader")
    '
    'FingerprintsColumnHeader
    '
    resources.ApplyResources(Me.FingerprintsColumnHeader, "FingerprintsColumnHeader")
    '
    'GroupColumnHeader
    '
    resources.ApplyResources(Me.GroupColumnHeader, "GroupColumnHeader")
    '
    'WebColumnHeader
    '
    resources.ApplyResources(Me.WebColumnHeader, "WebColumnHeader")
    '
    'UsersContextMenuStrip
    '
    Me.UsersContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NuovoToolStripMenuItem, Me.ModificaToolStripMenuItem, Me.ImpostaGruppoToolStripMenuItem, Me.ToolStripMenuItem1, Me.EliminaToolStripMenuItem, Me.ToolStripMenuItem2, Me.ImpronteToolStripMenuItem, Me.AttivaToolStripMenuItem, Me.DisattivaToolStripMenuItem})
    Me.UsersContextMenuStrip.Name = "UsersContextMenuStrip"
    resources.ApplyResources(Me.UsersContextMenuStrip, "UsersContextMenuStrip")
    '
    'NuovoToolStripMenuItem
    '
    Me.NuovoToolStripMenuItem.Image = My.Resources.Resources.Add16
    Me.NuovoToolStripMenuItem.Name = "NuovoToolStripMenuItem"
    resources.ApplyResources(Me.NuovoToolStripMenuItem, "NuovoToolStripMenuItem")
    '
    'ModificaToolStripMenuItem
    '
    resources.ApplyResources(Me.ModificaToolStripMenuItem, "ModificaToolStripMenuItem")
    Me.ModificaToolStripMenuItem.Image = My.Resources.Resources.Edit16
    Me.ModificaToolStripMenuItem.Name = "ModificaToolStripMenuItem"
    '
    'ImpostaGruppoToolStripMenuItem
    '
    Me.ImpostaGruppoToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetGroupNoneToolStripMenuItem})
    Me.ImpostaGruppoToolStripMenuItem.Image = My.Resources.Resources.UsersFolder16
    Me.ImpostaGruppoToolStripMenuItem.Name = "ImpostaGruppoToolStripMenuItem"
    resources.ApplyResources(Me.ImpostaGruppoToolStripMenuItem, "ImpostaGruppoToolStripMenuItem")
    '
    'SetGroupNoneToolStripMenuItem
    '
    Me.SetGroupNoneToolStripMenuItem.Image = My.Resources.Resources.Cancel16
    Me.SetGroupNoneToolStripMenuItem.Name = "SetGroupNoneToolStripMenuItem"
    resources.ApplyResources(Me.SetGroupNoneToolStripMenuItem, "SetGroupNoneToolStripMenuItem")
    '
    'ToolStripMenuItem1
    '
    Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
    resources.ApplyResources(Me.ToolStripMenuItem1, "ToolStripMenuItem1")
    '
    'EliminaToolStripMenuItem
    '
    resources.ApplyResources(Me.EliminaToolStripMenuItem, "EliminaToolStripMenuItem")
    Me.EliminaToolStripMenuItem.Image = My.Resources.Resources.Remove16
    Me.EliminaToolStripMenuItem.Name = "EliminaToolStripMenuItem"
    '
    'ToolStripMenuItem2
    '
    Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
    resources.ApplyResources(Me.ToolStripMenuItem2, "ToolStripMenuItem2")
    '
    'ImpronteToolStripMenuItem
    '
    Me.ImpronteToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MemorizzaDaLettoreUSBToolStripMenuItem, Me.EliminaImpronteToolStripMenuItem})
    Me.ImpronteToolStripMenuItem.Image = My.Resources.Resources.Fingerprint16
    Me.ImpronteToolStripMenuItem.Name = "ImpronteToolStripMenuItem"
    resources.ApplyResources(Me.ImpronteToolStripMenuItem, "ImpronteToolStripMenuItem")
    '
    'MemorizzaDaLettoreUSBToolStripMenuItem
    '
    Me.MemorizzaDaLettoreUSBToolStripMenuItem.Image = My.Resources.Resources.Fingerprint16
    Me.MemorizzaDaLettoreUSBToolStripMenuItem.Name = "MemorizzaDaLettoreUSBToolStripMenuItem"
    resources.ApplyResources(Me.MemorizzaDaLettoreUSBToolStripMenuItem, "MemorizzaDaLettoreUSBToolStripMenuItem")
    '
    'EliminaImpronteToolStripMenuItem
    '
    Me.EliminaImpronteToolStripMenuItem.Image = My.Resources.Resources.NoAction16
    Me.EliminaImpronteToolStripMenuItem.Name = "EliminaImpronteToolStripMenuItem"
    resources.ApplyResources(Me.EliminaImpronteToolStripMenuItem, "EliminaImpronteToolStripMenuItem")
    '
    'AttivaToolStripMenuItem
    '
    Me.AttivaToolStripMenuItem.Image = My.Resources.Resources.GreenLight16
    Me.AttivaToolStripMenuItem.Name = "AttivaToolStripMenuItem"
    resources.ApplyResources(Me.AttivaToolStripMenuItem, "AttivaToolStripMenuItem")
    '
    'DisattivaToolStripMenuItem
    '
    Me.DisattivaToolStripMenuItem.Image = My.Resources.Resources.RedLight16
    Me.DisattivaToolStripMenuItem.Name = "DisattivaToolStripMenuItem"
    resources.ApplyResources(Me.DisattivaToolStripMenuItem, "DisattivaToolStripMenuItem")
    '
    'UsersImageList
    '
    Me.UsersImageList.ImageStream = CType(resources.GetObject("UsersImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.UsersImageList.TransparentColor = System.Drawing.Color.Transparent
    Me.UsersImageList.Images.SetKeyName(0, "User")
    Me.UsersImageList.Images.SetKeyName(1, "Administrator")
    '
    'PanelToolStrip
    '
    resources.ApplyResources(Me.PanelToolStrip, "PanelToolStrip")
    Me.PanelToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CSVExportToolStripButton, Me.ToolStripSeparator4, Me.GroupsToolStripButton, Me.ToolStripSeparator5, Me.UserAddToolStripButton, Me.UserEditToolStripButton, Me.ToolStripSeparator1, Me.UserRemoveToolStripButton, Me.ToolStripSeparator2, Me.ToolStripLabel1, Me.ShowToolStripComboBox, Me.ToolStripLabel2, Me.FilterToolStripTextBox, Me.ToolStripLabel3, Me.GroupsToolStripComboBox})
    Me.PanelToolStrip.Name = "PanelToolStrip"
    '
    'CSVExportToolStripButton
    '
    Me.CSVExportToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.CSVExportToolStripButton.Image = My.Resources.Resources.Excel32
    resources.ApplyResources(Me.CSVExportToolStripButton, "CSVExportToolStripButton")
    Me.CSVExportToolStripButton.Name = "CSVExportToolStripButton"
    '
    'ToolStripSeparator4
    '
    Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
    resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
    '
    'GroupsToolStripButton
    '
    Me.GroupsToolStripButton.Image = My.Resources.Resources.UsersFolder32
    resources.ApplyResources(Me.GroupsToolStripButton, "GroupsToolStripButton")
    Me.GroupsToolStripButton.Name = "GroupsToolStripButton"
    '
    'ToolStripSeparator5
    '
    Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
    resources.ApplyResources(Me.ToolStripSeparator5, "ToolStripSeparator5")
    '
    'UserAddToolStripButton
    '
    Me.UserAddToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.UserAddToolStripButton.Image = My.Resources.Resources.Add32
    resources.ApplyResources(Me.UserAddToolStripButton, "UserAddToolStripButton")
    Me.UserAddToolStripButton.Name = "UserAddToolStripButton"
    '
    'UserEditToolStripButton
    '
    Me.UserEditToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    resources.ApplyResources(Me.UserEditToolStripButton, "UserEditToolStripButton")
    Me.UserEditToolStripButton.Image = My.Resources.Resources.Edit32
    Me.UserEditToolStripButton.Name = "UserEditToolStripButton"
    '
    'ToolStripSeparator1
    '
    Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
    resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
    '
    'UserRemoveToolStripButton
    '
    Me.UserRemoveToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    resources.ApplyResources(Me.UserRemoveToolStripButton, "UserRemoveToolStripButton")
    Me.UserRemoveToolStripButton.Image = My.Resources.Resources.Remove32
    Me.UserRemoveToolStripButton.Name = "UserRemoveToolStripButton"
    '
    'ToolStripSeparator2
    '
    Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
    resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
    '
    'ToolStripLabel1
    '
    Me.ToolStripLabel1.Name = "ToolStripLabel1"
    resources.ApplyResources(Me.ToolStripLabel1, "ToolStripLabel1")
    '
    'ShowToolStripComboBox
    '
    Me.ShowToolStripComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    resources.ApplyResources(Me.ShowToolStripComboBox, "ShowToolStripComboBox")
    Me.ShowToolStripComboBox.Items.AddRange(New Object() {resources.GetString("ShowToolStripComboBox.Items"), resources.GetString("ShowToolStripComboBox.Items1"), resources.GetString("ShowToolStripComboBox.Items2")})
    Me.ShowToolStripComboBox.Name = "ShowToolStripComboBox"
    '
    'ToolStripLabel2
    '
    Me.ToolStripLabel2.Name = "ToolStripLabel2"
    resources.ApplyResources(Me.ToolStripLabel2, "ToolStripLabel2")
    '
    'FilterToolStripTextBox
    '
    resources.ApplyResources(Me.FilterToolStripTextBox, "FilterToolStripTextBox")
    Me.FilterToolStripTextBox.Name = "FilterToolStripTextBox"
    Me.FilterToolStripTextBox.TextBox.MinimumSize = New System.Drawing.Size(100, 0)
    '
    'ToolStripLabel3
    '
    Me.ToolStripLabel3.Name = "ToolStripLabel3"
    resources.ApplyResources(Me.ToolStripLabel3, "ToolStripLabel3")
    '
    'GroupsToolStripComboBox
    '
    Me.GroupsToolStripComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    resources.ApplyResources(Me.GroupsToolStripComboBox, "GroupsToolStripComboBox")
    Me.GroupsToolStripComboBox.Items.AddRange(New Object() {resources.GetString("GroupsToolStripComboBox.Items"), resources.GetString("GroupsToolStripComboBox.Items1"), resources.GetString("GroupsToolStripComboBox.Items2")})
    Me.GroupsToolStripComboBox.Name = "GroupsToolStripComboBox"
    '
    'FilterTimer
    '
    Me.FilterTimer.Interval = 2000
    '
    'CSVSaveFileDialog
    '
    Me.CSVSaveFileDialog.DefaultExt = "csv"
    resources.ApplyResources(Me.CSVSaveFileDialog, "CSVSaveFileDialog")
    '
    'CommToolStrip
    '
    resources.ApplyResources(Me.CommToolStrip, "CommToolStrip")
    Me.CommToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImportToolStripButton, Me.UpdateDevicesToolStripButton, Me.ReceiveUsersFromDeviceToolStripButton, Me.CaricaSuPendriveToolStripButton})
    Me.CommToolStrip.Name = "CommToolStrip"
    '
    'ImportToolStripButton
    '
    Me.ImportToolStripButton.Image = My.Resources.Resources.OpenFolder32
    resources.ApplyResources(Me.ImportToolStripButton, "ImportToolStripButton")
    Me.ImportToolStripButton.Name = "ImportToolStripButton"
    '
    'UpdateDevicesToolStripButton
    '
    Me.UpdateDevicesToolStripButton.Image = My.Resources.Resources.ArrowUp32
    resources.ApplyResources(Me.UpdateDevicesToolStripButton, "UpdateDevicesToolStripButton")
    Me.UpdateDevicesToolStripButton.Name = "UpdateDevicesToolStripButton"
    '
    'ReceiveUsersFromDeviceToolStripButton
    '
    Me.ReceiveUsersFromDeviceToolStripButton.Image = My.Resources.Resources.ArrowDown32
    resources.ApplyResources(Me.ReceiveUsersFromDeviceToolStripButton, "ReceiveUsersFromDeviceToolStripButton")
    Me.ReceiveUsersFromDeviceToolStripButton.Name = "ReceiveUsersFromDeviceToolStripButton"
    '
    'CaricaSuPendriveToolStripButton
    '
    Me.CaricaSuPendriveToolStripButton.Image = My.Resources.Resources.PenDrive32
    resources.ApplyResources(Me.CaricaSuPendriveToolStripButton, "CaricaSuPendriveToolStripButton")
    Me.CaricaSuPendriveToolStripButton.Name = "CaricaSuPendriveToolStripButton"
    '
    'UsersPanel
    '
    resources.ApplyResources(Me, "$this")
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.UsersListView)
    Me.Controls.Add(Me.CommToolStrip)
    Me.Controls.Add(Me.PanelToolStrip)
    Me.MainToolstripButtonName = "UsersToolStripButton"
    Me.Name = "UsersPanel"
    Me.Controls.SetChildIndex(Me.PanelToolStrip, 0)
    Me.Controls.SetChildIndex(Me.CommToolStrip, 0)
    Me.Controls.SetChildIndex(Me.UsersListView, 0)
    Me.UsersContextMenuStrip.ResumeLayout(False)
    Me.PanelToolStrip.ResumeLayout(False)
    Me.PanelToolStrip.PerformLayout()
    Me.CommToolStrip.ResumeLayout(False)
    Me.CommToolStrip.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

End Sub
    Friend WithEvents UsersListView As System.Windows.Forms.ListView
    Friend WithEvents PanelToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents UserAddToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents UserRemoveToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents UserEditToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CodeColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents NameColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents SurnameColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents RFIDColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents PasswordColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents TypeColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents UsersImageList As System.Windows.Forms.ImageList
    Friend WithEvents UsersContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents NuovoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModificaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EliminaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ShowToolStripComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AttivaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DisattivaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents FilterToolStripTextBox As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents FilterTimer As System.Windows.Forms.Timer
    Friend WithEvents ImpronteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MemorizzaDaLettoreUSBToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EliminaImpronteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FingerprintsColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents CSVExportToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CSVSaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents WebColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupsToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents GroupsToolStripComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents CommToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents UpdateDevicesToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ReceiveUsersFromDeviceToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents GroupColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImpostaGruppoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetGroupNoneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CaricaSuPendriveToolStripButton As System.Windows.Forms.ToolStripButton
End Class
