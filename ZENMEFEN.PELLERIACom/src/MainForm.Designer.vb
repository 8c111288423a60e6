<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MainForm
    Inherits PersistentForm

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.MainToolStripContainer = New System.Windows.Forms.ToolStripContainer()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.CancelToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ContentPanel = New System.Windows.Forms.Panel()
        Me.DefaultPanel = New System.Windows.Forms.Panel()
        Me.DownloadBatchesListView = New System.Windows.Forms.ListView()
        Me.IDColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DateTimeColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.OKDevicesColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.KODevicesColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TimbCountColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DescrColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ModeColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DefaultTopPanel = New System.Windows.Forms.Panel()
        Me.BatchesTitleLabel = New System.Windows.Forms.Label()
        Me.RefreshButton = New System.Windows.Forms.Button()
        Me.DBSizeValueLabel = New System.Windows.Forms.Label()
        Me.DBSizeTitleLabel = New System.Windows.Forms.Label()
        Me.UsersCountValueLabel = New System.Windows.Forms.Label()
        Me.UsersCountTitleLabel = New System.Windows.Forms.Label()
        Me.TimbsCountValueLabel = New System.Windows.Forms.Label()
        Me.TimbsCountTitleLabel = New System.Windows.Forms.Label()
        Me.TermsPanel = New System.Windows.Forms.Panel()
        Me.TermsListView = New System.Windows.Forms.ListView()
        Me.TermsContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AggiungiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RimuoviToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ConfiguraToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModificaIndirizzoIPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DetectIPAddressToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.AttivaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisattivaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LastSeparatorToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.ReinviareAnagraficaCompletaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OperazioniTecnicheToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AttivaDisattivaRegistrazioneDebugToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.EmettiSuonoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CancellaIDInstallazioneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TermsImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.InactiveShowCheckBox = New System.Windows.Forms.CheckBox()
        Me.TermsToolStrip = New System.Windows.Forms.ToolStrip()
        Me.AddDeviceToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.RemoveDeviceToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip()
        Me.UsersToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.TimbsToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.TimbEditToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.CartelliniToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.TimbDownloadToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.SynchroToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.USBTimbdownloadToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.WorkcodesToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ConfigToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.HelpToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.HelpContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.GuidaInLineaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ArgomentiDellaRigaDiComandoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.RichiediAssistenzaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RichiediTeleassistenzaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ControllaAggiornamentiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PaginaWebAggiornamentiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChangelogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CompletoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SoloDallultimaVersioneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InformazioniSuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AfterLoadTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.MainToolStripContainer.BottomToolStripPanel.SuspendLayout()
        Me.MainToolStripContainer.ContentPanel.SuspendLayout()
        Me.MainToolStripContainer.TopToolStripPanel.SuspendLayout()
        Me.MainToolStripContainer.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        Me.DefaultPanel.SuspendLayout()
        Me.DefaultTopPanel.SuspendLayout()
        Me.TermsPanel.SuspendLayout()
        Me.TermsContextMenuStrip.SuspendLayout()
        Me.TermsToolStrip.SuspendLayout()
        Me.MainToolStrip.SuspendLayout()
        Me.HelpContextMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainToolStripContainer
        '
        resources.ApplyResources(Me.MainToolStripContainer, "MainToolStripContainer")
        '
        'MainToolStripContainer.BottomToolStripPanel
        '
        resources.ApplyResources(Me.MainToolStripContainer.BottomToolStripPanel, "MainToolStripContainer.BottomToolStripPanel")
        Me.MainToolStripContainer.BottomToolStripPanel.Controls.Add(Me.StatusStrip)
        Me.ToolTips.SetToolTip(Me.MainToolStripContainer.BottomToolStripPanel, resources.GetString("MainToolStripContainer.BottomToolStripPanel.ToolTip"))
        '
        'MainToolStripContainer.ContentPanel
        '
        resources.ApplyResources(Me.MainToolStripContainer.ContentPanel, "MainToolStripContainer.ContentPanel")
        Me.MainToolStripContainer.ContentPanel.Controls.Add(Me.ContentPanel)
        Me.MainToolStripContainer.ContentPanel.Controls.Add(Me.TermsPanel)
        Me.ToolTips.SetToolTip(Me.MainToolStripContainer.ContentPanel, resources.GetString("MainToolStripContainer.ContentPanel.ToolTip"))
        resources.ApplyResources(Me.MainToolStripContainer.LeftToolStripPanel, "MainToolStripContainer.LeftToolStripPanel")
        Me.ToolTips.SetToolTip(Me.MainToolStripContainer.LeftToolStripPanel, resources.GetString("MainToolStripContainer.LeftToolStripPanel.ToolTip"))
        Me.MainToolStripContainer.Name = "MainToolStripContainer"
        resources.ApplyResources(Me.MainToolStripContainer.RightToolStripPanel, "MainToolStripContainer.RightToolStripPanel")
        Me.ToolTips.SetToolTip(Me.MainToolStripContainer.RightToolStripPanel, resources.GetString("MainToolStripContainer.RightToolStripPanel.ToolTip"))
        Me.ToolTips.SetToolTip(Me.MainToolStripContainer, resources.GetString("MainToolStripContainer.ToolTip"))
        '
        'MainToolStripContainer.TopToolStripPanel
        '
        resources.ApplyResources(Me.MainToolStripContainer.TopToolStripPanel, "MainToolStripContainer.TopToolStripPanel")
        Me.MainToolStripContainer.TopToolStripPanel.Controls.Add(Me.MainToolStrip)
        Me.ToolTips.SetToolTip(Me.MainToolStripContainer.TopToolStripPanel, resources.GetString("MainToolStripContainer.TopToolStripPanel.ToolTip"))
        '
        'StatusStrip
        '
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel, Me.StatusProgressBar, Me.CancelToolStripStatusLabel})
        Me.StatusStrip.Name = "StatusStrip"
        Me.ToolTips.SetToolTip(Me.StatusStrip, resources.GetString("StatusStrip.ToolTip"))
        '
        'StatusLabel
        '
        resources.ApplyResources(Me.StatusLabel, "StatusLabel")
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Spring = True
        '
        'StatusProgressBar
        '
        resources.ApplyResources(Me.StatusProgressBar, "StatusProgressBar")
        Me.StatusProgressBar.Name = "StatusProgressBar"
        '
        'CancelToolStripStatusLabel
        '
        resources.ApplyResources(Me.CancelToolStripStatusLabel, "CancelToolStripStatusLabel")
        Me.CancelToolStripStatusLabel.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.CancelToolStripStatusLabel.BorderStyle = System.Windows.Forms.Border3DStyle.Raised
        Me.CancelToolStripStatusLabel.Image = My.Resources.Resources.Cancel16
        Me.CancelToolStripStatusLabel.Name = "CancelToolStripStatusLabel"
        '
        'ContentPanel
        '
        resources.ApplyResources(Me.ContentPanel, "ContentPanel")
        Me.ContentPanel.Controls.Add(Me.DefaultPanel)
        Me.ContentPanel.Name = "ContentPanel"
        Me.ToolTips.SetToolTip(Me.ContentPanel, resources.GetString("ContentPanel.ToolTip"))
        '
        'DefaultPanel
        '
        resources.ApplyResources(Me.DefaultPanel, "DefaultPanel")
        Me.DefaultPanel.Controls.Add(Me.DownloadBatchesListView)
        Me.DefaultPanel.Controls.Add(Me.DefaultTopPanel)
        Me.DefaultPanel.Name = "DefaultPanel"
        Me.ToolTips.SetToolTip(Me.DefaultPanel, resources.GetString("DefaultPanel.ToolTip"))
        '
        'DownloadBatchesListView
        '
        resources.ApplyResources(Me.DownloadBatchesListView, "DownloadBatchesListView")
        Me.DownloadBatchesListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.IDColumnHeader, Me.DateTimeColumnHeader, Me.OKDevicesColumnHeader, Me.KODevicesColumnHeader, Me.TimbCountColumnHeader, Me.DescrColumnHeader, Me.ModeColumnHeader})
        Me.DownloadBatchesListView.FullRowSelect = True
        Me.DownloadBatchesListView.GridLines = True
        Me.DownloadBatchesListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.DownloadBatchesListView.HideSelection = False
        Me.DownloadBatchesListView.Name = "DownloadBatchesListView"
        Me.ToolTips.SetToolTip(Me.DownloadBatchesListView, resources.GetString("DownloadBatchesListView.ToolTip"))
        Me.DownloadBatchesListView.UseCompatibleStateImageBehavior = False
        Me.DownloadBatchesListView.View = System.Windows.Forms.View.Details
        Me.DownloadBatchesListView.VirtualMode = True
        '
        'IDColumnHeader
        '
        resources.ApplyResources(Me.IDColumnHeader, "IDColumnHeader")
        '
        'DateTimeColumnHeader
        '
        resources.ApplyResources(Me.DateTimeColumnHeader, "DateTimeColumnHeader")
        '
        'OKDevicesColumnHeader
        '
        resources.ApplyResources(Me.OKDevicesColumnHeader, "OKDevicesColumnHeader")
        '
        'KODevicesColumnHeader
        '
        resources.ApplyResources(Me.KODevicesColumnHeader, "KODevicesColumnHeader")
        '
        'TimbCountColumnHeader
        '
        resources.ApplyResources(Me.TimbCountColumnHeader, "TimbCountColumnHeader")
        '
        'DescrColumnHeader
        '
        resources.ApplyResources(Me.DescrColumnHeader, "DescrColumnHeader")
        '
        'ModeColumnHeader
        '
        resources.ApplyResources(Me.ModeColumnHeader, "ModeColumnHeader")
        '
        'DefaultTopPanel
        '
        resources.ApplyResources(Me.DefaultTopPanel, "DefaultTopPanel")
        Me.DefaultTopPanel.Controls.Add(Me.BatchesTitleLabel)
        Me.DefaultTopPanel.Controls.Add(Me.RefreshButton)
        Me.DefaultTopPanel.Controls.Add(Me.DBSizeValueLabel)
        Me.DefaultTopPanel.Controls.Add(Me.DBSizeTitleLabel)
        Me.DefaultTopPanel.Controls.Add(Me.UsersCountValueLabel)
        Me.DefaultTopPanel.Controls.Add(Me.UsersCountTitleLabel)
        Me.DefaultTopPanel.Controls.Add(Me.TimbsCountValueLabel)
        Me.DefaultTopPanel.Controls.Add(Me.TimbsCountTitleLabel)
        Me.DefaultTopPanel.Name = "DefaultTopPanel"
        Me.ToolTips.SetToolTip(Me.DefaultTopPanel, resources.GetString("DefaultTopPanel.ToolTip"))
        '
        'BatchesTitleLabel
        '
        resources.ApplyResources(Me.BatchesTitleLabel, "BatchesTitleLabel")
        Me.BatchesTitleLabel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.BatchesTitleLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.BatchesTitleLabel.Name = "BatchesTitleLabel"
        Me.ToolTips.SetToolTip(Me.BatchesTitleLabel, resources.GetString("BatchesTitleLabel.ToolTip"))
        '
        'RefreshButton
        '
        resources.ApplyResources(Me.RefreshButton, "RefreshButton")
        Me.RefreshButton.Image = My.Resources.Resources.Refresh16
        Me.RefreshButton.Name = "RefreshButton"
        Me.ToolTips.SetToolTip(Me.RefreshButton, resources.GetString("RefreshButton.ToolTip"))
        Me.RefreshButton.UseVisualStyleBackColor = True
        '
        'DBSizeValueLabel
        '
        resources.ApplyResources(Me.DBSizeValueLabel, "DBSizeValueLabel")
        Me.DBSizeValueLabel.Name = "DBSizeValueLabel"
        Me.ToolTips.SetToolTip(Me.DBSizeValueLabel, resources.GetString("DBSizeValueLabel.ToolTip"))
        '
        'DBSizeTitleLabel
        '
        resources.ApplyResources(Me.DBSizeTitleLabel, "DBSizeTitleLabel")
        Me.DBSizeTitleLabel.Name = "DBSizeTitleLabel"
        Me.ToolTips.SetToolTip(Me.DBSizeTitleLabel, resources.GetString("DBSizeTitleLabel.ToolTip"))
        '
        'UsersCountValueLabel
        '
        resources.ApplyResources(Me.UsersCountValueLabel, "UsersCountValueLabel")
        Me.UsersCountValueLabel.Name = "UsersCountValueLabel"
        Me.ToolTips.SetToolTip(Me.UsersCountValueLabel, resources.GetString("UsersCountValueLabel.ToolTip"))
        '
        'UsersCountTitleLabel
        '
        resources.ApplyResources(Me.UsersCountTitleLabel, "UsersCountTitleLabel")
        Me.UsersCountTitleLabel.Name = "UsersCountTitleLabel"
        Me.ToolTips.SetToolTip(Me.UsersCountTitleLabel, resources.GetString("UsersCountTitleLabel.ToolTip"))
        '
        'TimbsCountValueLabel
        '
        resources.ApplyResources(Me.TimbsCountValueLabel, "TimbsCountValueLabel")
        Me.TimbsCountValueLabel.Name = "TimbsCountValueLabel"
        Me.ToolTips.SetToolTip(Me.TimbsCountValueLabel, resources.GetString("TimbsCountValueLabel.ToolTip"))
        '
        'TimbsCountTitleLabel
        '
        resources.ApplyResources(Me.TimbsCountTitleLabel, "TimbsCountTitleLabel")
        Me.TimbsCountTitleLabel.Name = "TimbsCountTitleLabel"
        Me.ToolTips.SetToolTip(Me.TimbsCountTitleLabel, resources.GetString("TimbsCountTitleLabel.ToolTip"))
        '
        'TermsPanel
        '
        resources.ApplyResources(Me.TermsPanel, "TermsPanel")
        Me.TermsPanel.Controls.Add(Me.TermsListView)
        Me.TermsPanel.Controls.Add(Me.InactiveShowCheckBox)
        Me.TermsPanel.Controls.Add(Me.TermsToolStrip)
        Me.TermsPanel.Name = "TermsPanel"
        Me.ToolTips.SetToolTip(Me.TermsPanel, resources.GetString("TermsPanel.ToolTip"))
        '
        'TermsListView
        '
        resources.ApplyResources(Me.TermsListView, "TermsListView")
        Me.TermsListView.ContextMenuStrip = Me.TermsContextMenuStrip
        Me.TermsListView.HideSelection = False
        Me.TermsListView.LabelEdit = True
        Me.TermsListView.LargeImageList = Me.TermsImageList
        Me.TermsListView.MultiSelect = False
        Me.TermsListView.Name = "TermsListView"
        Me.ToolTips.SetToolTip(Me.TermsListView, resources.GetString("TermsListView.ToolTip"))
        Me.TermsListView.UseCompatibleStateImageBehavior = False
        '
        'TermsContextMenuStrip
        '
        resources.ApplyResources(Me.TermsContextMenuStrip, "TermsContextMenuStrip")
        Me.TermsContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AggiungiToolStripMenuItem, Me.RimuoviToolStripMenuItem, Me.ToolStripMenuItem1, Me.ConfiguraToolStripMenuItem, Me.ModificaIndirizzoIPToolStripMenuItem, Me.DetectIPAddressToolStripMenuItem, Me.ToolStripMenuItem2, Me.AttivaToolStripMenuItem, Me.DisattivaToolStripMenuItem, Me.LastSeparatorToolStripMenuItem, Me.ReinviareAnagraficaCompletaToolStripMenuItem, Me.OperazioniTecnicheToolStripMenuItem})
        Me.TermsContextMenuStrip.Name = "TermsContextMenuStrip"
        Me.ToolTips.SetToolTip(Me.TermsContextMenuStrip, resources.GetString("TermsContextMenuStrip.ToolTip"))
        '
        'AggiungiToolStripMenuItem
        '
        resources.ApplyResources(Me.AggiungiToolStripMenuItem, "AggiungiToolStripMenuItem")
        Me.AggiungiToolStripMenuItem.Image = My.Resources.Resources.Add16
        Me.AggiungiToolStripMenuItem.Name = "AggiungiToolStripMenuItem"
        '
        'RimuoviToolStripMenuItem
        '
        resources.ApplyResources(Me.RimuoviToolStripMenuItem, "RimuoviToolStripMenuItem")
        Me.RimuoviToolStripMenuItem.Image = My.Resources.Resources.Remove16
        Me.RimuoviToolStripMenuItem.Name = "RimuoviToolStripMenuItem"
        '
        'ToolStripMenuItem1
        '
        resources.ApplyResources(Me.ToolStripMenuItem1, "ToolStripMenuItem1")
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        '
        'ConfiguraToolStripMenuItem
        '
        resources.ApplyResources(Me.ConfiguraToolStripMenuItem, "ConfiguraToolStripMenuItem")
        Me.ConfiguraToolStripMenuItem.Image = My.Resources.Resources.Gears16
        Me.ConfiguraToolStripMenuItem.Name = "ConfiguraToolStripMenuItem"
        '
        'ModificaIndirizzoIPToolStripMenuItem
        '
        resources.ApplyResources(Me.ModificaIndirizzoIPToolStripMenuItem, "ModificaIndirizzoIPToolStripMenuItem")
        Me.ModificaIndirizzoIPToolStripMenuItem.Image = My.Resources.Resources.Customize16
        Me.ModificaIndirizzoIPToolStripMenuItem.Name = "ModificaIndirizzoIPToolStripMenuItem"
        '
        'DetectIPAddressToolStripMenuItem
        '
        resources.ApplyResources(Me.DetectIPAddressToolStripMenuItem, "DetectIPAddressToolStripMenuItem")
        Me.DetectIPAddressToolStripMenuItem.Image = My.Resources.Resources.Refresh16
        Me.DetectIPAddressToolStripMenuItem.Name = "DetectIPAddressToolStripMenuItem"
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
        'LastSeparatorToolStripMenuItem
        '
        resources.ApplyResources(Me.LastSeparatorToolStripMenuItem, "LastSeparatorToolStripMenuItem")
        Me.LastSeparatorToolStripMenuItem.Name = "LastSeparatorToolStripMenuItem"
        '
        'ReinviareAnagraficaCompletaToolStripMenuItem
        '
        resources.ApplyResources(Me.ReinviareAnagraficaCompletaToolStripMenuItem, "ReinviareAnagraficaCompletaToolStripMenuItem")
        Me.ReinviareAnagraficaCompletaToolStripMenuItem.Image = My.Resources.Resources.Users32
        Me.ReinviareAnagraficaCompletaToolStripMenuItem.Name = "ReinviareAnagraficaCompletaToolStripMenuItem"
        '
        'OperazioniTecnicheToolStripMenuItem
        '
        resources.ApplyResources(Me.OperazioniTecnicheToolStripMenuItem, "OperazioniTecnicheToolStripMenuItem")
        Me.OperazioniTecnicheToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AttivaDisattivaRegistrazioneDebugToolStripMenuItem, Me.ToolStripMenuItem4, Me.EmettiSuonoToolStripMenuItem, Me.CancellaIDInstallazioneToolStripMenuItem})
        Me.OperazioniTecnicheToolStripMenuItem.Image = My.Resources.Resources.Exclamation16
        Me.OperazioniTecnicheToolStripMenuItem.Name = "OperazioniTecnicheToolStripMenuItem"
        '
        'AttivaDisattivaRegistrazioneDebugToolStripMenuItem
        '
        resources.ApplyResources(Me.AttivaDisattivaRegistrazioneDebugToolStripMenuItem, "AttivaDisattivaRegistrazioneDebugToolStripMenuItem")
        Me.AttivaDisattivaRegistrazioneDebugToolStripMenuItem.Image = My.Resources.Resources.Checkbox_Unchecked16
        Me.AttivaDisattivaRegistrazioneDebugToolStripMenuItem.Name = "AttivaDisattivaRegistrazioneDebugToolStripMenuItem"
        '
        'ToolStripMenuItem4
        '
        resources.ApplyResources(Me.ToolStripMenuItem4, "ToolStripMenuItem4")
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        '
        'EmettiSuonoToolStripMenuItem
        '
        resources.ApplyResources(Me.EmettiSuonoToolStripMenuItem, "EmettiSuonoToolStripMenuItem")
        Me.EmettiSuonoToolStripMenuItem.Image = My.Resources.Resources.Alarm16
        Me.EmettiSuonoToolStripMenuItem.Name = "EmettiSuonoToolStripMenuItem"
        '
        'CancellaIDInstallazioneToolStripMenuItem
        '
        resources.ApplyResources(Me.CancellaIDInstallazioneToolStripMenuItem, "CancellaIDInstallazioneToolStripMenuItem")
        Me.CancellaIDInstallazioneToolStripMenuItem.Image = My.Resources.Resources.Cancel16
        Me.CancellaIDInstallazioneToolStripMenuItem.Name = "CancellaIDInstallazioneToolStripMenuItem"
        '
        'TermsImageList
        '
        Me.TermsImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        resources.ApplyResources(Me.TermsImageList, "TermsImageList")
        Me.TermsImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'InactiveShowCheckBox
        '
        resources.ApplyResources(Me.InactiveShowCheckBox, "InactiveShowCheckBox")
        Me.InactiveShowCheckBox.Name = "InactiveShowCheckBox"
        Me.ToolTips.SetToolTip(Me.InactiveShowCheckBox, resources.GetString("InactiveShowCheckBox.ToolTip"))
        Me.InactiveShowCheckBox.UseVisualStyleBackColor = True
        '
        'TermsToolStrip
        '
        resources.ApplyResources(Me.TermsToolStrip, "TermsToolStrip")
        Me.TermsToolStrip.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.TermsToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddDeviceToolStripButton, Me.RemoveDeviceToolStripButton})
        Me.TermsToolStrip.Name = "TermsToolStrip"
        Me.ToolTips.SetToolTip(Me.TermsToolStrip, resources.GetString("TermsToolStrip.ToolTip"))
        '
        'AddDeviceToolStripButton
        '
        resources.ApplyResources(Me.AddDeviceToolStripButton, "AddDeviceToolStripButton")
        Me.AddDeviceToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddDeviceToolStripButton.Image = My.Resources.Resources.Add64
        Me.AddDeviceToolStripButton.Name = "AddDeviceToolStripButton"
        '
        'RemoveDeviceToolStripButton
        '
        resources.ApplyResources(Me.RemoveDeviceToolStripButton, "RemoveDeviceToolStripButton")
        Me.RemoveDeviceToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RemoveDeviceToolStripButton.Image = My.Resources.Resources.Remove32
        Me.RemoveDeviceToolStripButton.Name = "RemoveDeviceToolStripButton"
        '
        'MainToolStrip
        '
        resources.ApplyResources(Me.MainToolStrip, "MainToolStrip")
        Me.MainToolStrip.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UsersToolStripButton, Me.TimbsToolStripButton, Me.TimbEditToolStripButton, Me.CartelliniToolStripButton, Me.ToolStripSeparator3, Me.TimbDownloadToolStripButton, Me.SynchroToolStripButton, Me.USBTimbdownloadToolStripButton, Me.ToolStripSeparator2, Me.WorkcodesToolStripButton, Me.ConfigToolStripButton, Me.ToolStripSeparator4, Me.HelpToolStripButton})
        Me.MainToolStrip.Name = "MainToolStrip"
        Me.ToolTips.SetToolTip(Me.MainToolStrip, resources.GetString("MainToolStrip.ToolTip"))
        '
        'UsersToolStripButton
        '
        resources.ApplyResources(Me.UsersToolStripButton, "UsersToolStripButton")
        Me.UsersToolStripButton.Image = My.Resources.Resources.Users64
        Me.UsersToolStripButton.Name = "UsersToolStripButton"
        '
        'TimbsToolStripButton
        '
        resources.ApplyResources(Me.TimbsToolStripButton, "TimbsToolStripButton")
        Me.TimbsToolStripButton.Image = My.Resources.Resources.Find64
        Me.TimbsToolStripButton.Name = "TimbsToolStripButton"
        '
        'TimbEditToolStripButton
        '
        resources.ApplyResources(Me.TimbEditToolStripButton, "TimbEditToolStripButton")
        Me.TimbEditToolStripButton.Image = My.Resources.Resources.Spreadsheet64
        Me.TimbEditToolStripButton.Name = "TimbEditToolStripButton"
        '
        'CartelliniToolStripButton
        '
        resources.ApplyResources(Me.CartelliniToolStripButton, "CartelliniToolStripButton")
        Me.CartelliniToolStripButton.Image = My.Resources.Resources.PrintAndSave64
        Me.CartelliniToolStripButton.Name = "CartelliniToolStripButton"
        '
        'ToolStripSeparator3
        '
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        '
        'TimbDownloadToolStripButton
        '
        resources.ApplyResources(Me.TimbDownloadToolStripButton, "TimbDownloadToolStripButton")
        Me.TimbDownloadToolStripButton.Image = My.Resources.Resources.TermDownload64
        Me.TimbDownloadToolStripButton.Name = "TimbDownloadToolStripButton"
        '
        'SynchroToolStripButton
        '
        resources.ApplyResources(Me.SynchroToolStripButton, "SynchroToolStripButton")
        Me.SynchroToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SynchroToolStripButton.Image = My.Resources.Resources.Clock64
        Me.SynchroToolStripButton.Name = "SynchroToolStripButton"
        '
        'USBTimbdownloadToolStripButton
        '
        resources.ApplyResources(Me.USBTimbdownloadToolStripButton, "USBTimbdownloadToolStripButton")
        Me.USBTimbdownloadToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.USBTimbdownloadToolStripButton.Image = My.Resources.Resources.PenDrive64
        Me.USBTimbdownloadToolStripButton.Name = "USBTimbdownloadToolStripButton"
        '
        'ToolStripSeparator2
        '
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'WorkcodesToolStripButton
        '
        resources.ApplyResources(Me.WorkcodesToolStripButton, "WorkcodesToolStripButton")
        Me.WorkcodesToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.WorkcodesToolStripButton.Image = My.Resources.Resources.Elmetto64
        Me.WorkcodesToolStripButton.Name = "WorkcodesToolStripButton"
        '
        'ConfigToolStripButton
        '
        resources.ApplyResources(Me.ConfigToolStripButton, "ConfigToolStripButton")
        Me.ConfigToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ConfigToolStripButton.Image = My.Resources.Resources.GearFolder64
        Me.ConfigToolStripButton.Name = "ConfigToolStripButton"
        '
        'ToolStripSeparator4
        '
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        '
        'HelpToolStripButton
        '
        resources.ApplyResources(Me.HelpToolStripButton, "HelpToolStripButton")
        Me.HelpToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HelpToolStripButton.Image = My.Resources.Resources.Question64
        Me.HelpToolStripButton.Name = "HelpToolStripButton"
        '
        'HelpContextMenuStrip
        '
        resources.ApplyResources(Me.HelpContextMenuStrip, "HelpContextMenuStrip")
        Me.HelpContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GuidaInLineaToolStripMenuItem, Me.ArgomentiDellaRigaDiComandoToolStripMenuItem, Me.ToolStripMenuItem5, Me.RichiediAssistenzaToolStripMenuItem, Me.RichiediTeleassistenzaToolStripMenuItem, Me.ToolStripMenuItem6, Me.ControllaAggiornamentiToolStripMenuItem, Me.PaginaWebAggiornamentiToolStripMenuItem, Me.ChangelogToolStripMenuItem, Me.InformazioniSuToolStripMenuItem})
        Me.HelpContextMenuStrip.Name = "HelpContextMenuStrip"
        Me.ToolTips.SetToolTip(Me.HelpContextMenuStrip, resources.GetString("HelpContextMenuStrip.ToolTip"))
        '
        'GuidaInLineaToolStripMenuItem
        '
        resources.ApplyResources(Me.GuidaInLineaToolStripMenuItem, "GuidaInLineaToolStripMenuItem")
        Me.GuidaInLineaToolStripMenuItem.Name = "GuidaInLineaToolStripMenuItem"
        '
        'ArgomentiDellaRigaDiComandoToolStripMenuItem
        '
        resources.ApplyResources(Me.ArgomentiDellaRigaDiComandoToolStripMenuItem, "ArgomentiDellaRigaDiComandoToolStripMenuItem")
        Me.ArgomentiDellaRigaDiComandoToolStripMenuItem.Name = "ArgomentiDellaRigaDiComandoToolStripMenuItem"
        '
        'ToolStripMenuItem5
        '
        resources.ApplyResources(Me.ToolStripMenuItem5, "ToolStripMenuItem5")
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        '
        'RichiediAssistenzaToolStripMenuItem
        '
        resources.ApplyResources(Me.RichiediAssistenzaToolStripMenuItem, "RichiediAssistenzaToolStripMenuItem")
        Me.RichiediAssistenzaToolStripMenuItem.Name = "RichiediAssistenzaToolStripMenuItem"
        '
        'RichiediTeleassistenzaToolStripMenuItem
        '
        resources.ApplyResources(Me.RichiediTeleassistenzaToolStripMenuItem, "RichiediTeleassistenzaToolStripMenuItem")
        Me.RichiediTeleassistenzaToolStripMenuItem.Name = "RichiediTeleassistenzaToolStripMenuItem"
        '
        'ToolStripMenuItem6
        '
        resources.ApplyResources(Me.ToolStripMenuItem6, "ToolStripMenuItem6")
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        '
        'ControllaAggiornamentiToolStripMenuItem
        '
        resources.ApplyResources(Me.ControllaAggiornamentiToolStripMenuItem, "ControllaAggiornamentiToolStripMenuItem")
        Me.ControllaAggiornamentiToolStripMenuItem.Name = "ControllaAggiornamentiToolStripMenuItem"
        '
        'PaginaWebAggiornamentiToolStripMenuItem
        '
        resources.ApplyResources(Me.PaginaWebAggiornamentiToolStripMenuItem, "PaginaWebAggiornamentiToolStripMenuItem")
        Me.PaginaWebAggiornamentiToolStripMenuItem.Name = "PaginaWebAggiornamentiToolStripMenuItem"
        '
        'ChangelogToolStripMenuItem
        '
        resources.ApplyResources(Me.ChangelogToolStripMenuItem, "ChangelogToolStripMenuItem")
        Me.ChangelogToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CompletoToolStripMenuItem, Me.SoloDallultimaVersioneToolStripMenuItem})
        Me.ChangelogToolStripMenuItem.Name = "ChangelogToolStripMenuItem"
        '
        'CompletoToolStripMenuItem
        '
        resources.ApplyResources(Me.CompletoToolStripMenuItem, "CompletoToolStripMenuItem")
        Me.CompletoToolStripMenuItem.Name = "CompletoToolStripMenuItem"
        '
        'SoloDallultimaVersioneToolStripMenuItem
        '
        resources.ApplyResources(Me.SoloDallultimaVersioneToolStripMenuItem, "SoloDallultimaVersioneToolStripMenuItem")
        Me.SoloDallultimaVersioneToolStripMenuItem.Name = "SoloDallultimaVersioneToolStripMenuItem"
        '
        'InformazioniSuToolStripMenuItem
        '
        resources.ApplyResources(Me.InformazioniSuToolStripMenuItem, "InformazioniSuToolStripMenuItem")
        Me.InformazioniSuToolStripMenuItem.Name = "InformazioniSuToolStripMenuItem"
        '
        'AfterLoadTimer
        '
        Me.AfterLoadTimer.Interval = 500
        '
        'MainForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MainToolStripContainer)
        Me.Name = "MainForm"
        Me.ToolTips.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.MainToolStripContainer.BottomToolStripPanel.ResumeLayout(False)
        Me.MainToolStripContainer.BottomToolStripPanel.PerformLayout()
        Me.MainToolStripContainer.ContentPanel.ResumeLayout(False)
        Me.MainToolStripContainer.TopToolStripPanel.ResumeLayout(False)
        Me.MainToolStripContainer.TopToolStripPanel.PerformLayout()
        Me.MainToolStripContainer.ResumeLayout(False)
        Me.MainToolStripContainer.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ContentPanel.ResumeLayout(False)
        Me.DefaultPanel.ResumeLayout(False)
        Me.DefaultTopPanel.ResumeLayout(False)
        Me.DefaultTopPanel.PerformLayout()
        Me.TermsPanel.ResumeLayout(False)
        Me.TermsPanel.PerformLayout()
        Me.TermsContextMenuStrip.ResumeLayout(False)
        Me.TermsToolStrip.ResumeLayout(False)
        Me.TermsToolStrip.PerformLayout()
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.HelpContextMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TermsImageList As ImageList
    Friend WithEvents MainToolStripContainer As ToolStripContainer
    Friend WithEvents MainToolStrip As ToolStrip
    Friend WithEvents UsersToolStripButton As ToolStripButton
    Friend WithEvents TimbsToolStripButton As ToolStripButton
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents ConfigToolStripButton As ToolStripButton
    Friend WithEvents StatusStrip As StatusStrip
    Friend WithEvents StatusLabel As ToolStripStatusLabel
    Friend WithEvents StatusProgressBar As ToolStripProgressBar
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents TimbDownloadToolStripButton As ToolStripButton
    Friend WithEvents ContentPanel As Panel
    Friend WithEvents TermsContextMenuStrip As ContextMenuStrip
    Friend WithEvents ConfiguraToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CancelToolStripStatusLabel As ToolStripStatusLabel
    Friend WithEvents AggiungiToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RimuoviToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents SynchroToolStripButton As ToolStripButton
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents AttivaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DisattivaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TermsPanel As Panel
    Friend WithEvents TermsListView As ListView
    Friend WithEvents InactiveShowCheckBox As CheckBox
    Friend WithEvents DefaultPanel As Panel
    Friend WithEvents DownloadBatchesListView As ListView
    Friend WithEvents IDColumnHeader As ColumnHeader
    Friend WithEvents DateTimeColumnHeader As ColumnHeader
    Friend WithEvents OKDevicesColumnHeader As ColumnHeader
    Friend WithEvents KODevicesColumnHeader As ColumnHeader
    Friend WithEvents TimbCountColumnHeader As ColumnHeader
    Friend WithEvents DescrColumnHeader As ColumnHeader
    Friend WithEvents ModeColumnHeader As ColumnHeader
    Friend WithEvents DefaultTopPanel As Panel
    Friend WithEvents DBSizeValueLabel As Label
    Friend WithEvents DBSizeTitleLabel As Label
    Friend WithEvents UsersCountValueLabel As Label
    Friend WithEvents UsersCountTitleLabel As Label
    Friend WithEvents TimbsCountValueLabel As Label
    Friend WithEvents TimbsCountTitleLabel As Label
    Friend WithEvents RefreshButton As Button
    Friend WithEvents BatchesTitleLabel As Label
    Friend WithEvents LastSeparatorToolStripMenuItem As ToolStripSeparator
    Friend WithEvents OperazioniTecnicheToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AttivaDisattivaRegistrazioneDebugToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As ToolStripSeparator
    Friend WithEvents EmettiSuonoToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ModificaIndirizzoIPToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TimbEditToolStripButton As ToolStripButton
    Friend WithEvents CartelliniToolStripButton As ToolStripButton
    Friend WithEvents HelpToolStripButton As ToolStripButton
    Friend WithEvents HelpContextMenuStrip As ContextMenuStrip
    Friend WithEvents GuidaInLineaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As ToolStripSeparator
    Friend WithEvents ChangelogToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CompletoToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SoloDallultimaVersioneToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents InformazioniSuToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents ControllaAggiornamentiToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RichiediAssistenzaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As ToolStripSeparator
    Friend WithEvents PaginaWebAggiornamentiToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents WorkcodesToolStripButton As ToolStripButton
    Friend WithEvents ReinviareAnagraficaCompletaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents USBTimbdownloadToolStripButton As ToolStripButton
    Friend WithEvents TermsToolStrip As ToolStrip
    Friend WithEvents AddDeviceToolStripButton As ToolStripButton
    Friend WithEvents RemoveDeviceToolStripButton As ToolStripButton
    Friend WithEvents AfterLoadTimer As Timer
    Friend WithEvents DetectIPAddressToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ArgomentiDellaRigaDiComandoToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CancellaIDInstallazioneToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RichiediTeleassistenzaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolTips As ToolTip
End Class
