<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigPanel
    Inherits ZENMEFEN.PELLERIACom.PanelBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConfigPanel))
        Me.AutoDetectCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.AutoSyncCheckBox = New System.Windows.Forms.CheckBox()
        Me.AutoExportCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ArchiveButton = New System.Windows.Forms.Button()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.ConfigTabs = New System.Windows.Forms.TabControl()
        Me.TermsTabPage = New System.Windows.Forms.TabPage()
        Me.CheckAndSetInstallationIDLabel = New System.Windows.Forms.Label()
        Me.CheckAndSetInstallationIDCheckBox = New System.Windows.Forms.CheckBox()
        Me.TryToDetectMACAddressAgainButton = New System.Windows.Forms.Button()
        Me.EnableDHCPCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.AllowOrphanTimbsCheckBox = New System.Windows.Forms.CheckBox()
        Me.AutoRefreshTermInfoCheckBox = New System.Windows.Forms.CheckBox()
        Me.AutoRefreshTermInfoLabel = New System.Windows.Forms.Label()
        Me.DBTabPage = New System.Windows.Forms.TabPage()
        Me.DBFilePathBrowseButton = New System.Windows.Forms.Button()
        Me.DBFilePathTextBox = New System.Windows.Forms.TextBox()
        Me.NetworkPCRadioButton = New System.Windows.Forms.RadioButton()
        Me.LocalPCRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.ArchivePathLabel = New System.Windows.Forms.Label()
        Me.ArchivePathTextBox = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ArchivePathBrowseButton = New System.Windows.Forms.Button()
        Me.AutoArchiveCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.AutoArchivePanel = New System.Windows.Forms.Panel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.AutoArchiveMonthsNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.AutoBackupLabel = New System.Windows.Forms.Label()
        Me.AutoBackupCheckBox = New System.Windows.Forms.CheckBox()
        Me.OptionsTabPage = New System.Windows.Forms.TabPage()
        Me.ShowAdvancedControlsCheckBox = New System.Windows.Forms.CheckBox()
        Me.ShowAdvancedControlsLabel = New System.Windows.Forms.Label()
        Me.RestartRequiredLabel = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.LanguageComboBox = New System.Windows.Forms.ComboBox()
        Me.LanguageLabel = New System.Windows.Forms.Label()
        Me.PenDriveAutoDetectCheckBox = New System.Windows.Forms.CheckBox()
        Me.CheckUpdatesAtStartupCheckBox = New System.Windows.Forms.CheckBox()
        Me.CheckUpdatesAtStartupLabel = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ShowWorkcodeTimbsCheckBox = New System.Windows.Forms.CheckBox()
        Me.ShowDownloadExceptionsCheckBox = New System.Windows.Forms.CheckBox()
        Me.ShowDownloadExceptionsLabel = New System.Windows.Forms.Label()
        Me.ShiftTabPage = New System.Windows.Forms.TabPage()
        Me.ShiftExportTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.ShitInfoLabel = New System.Windows.Forms.Label()
        Me.ShiftParamsGroupBox = New System.Windows.Forms.GroupBox()
        Me.ShiftElabButton = New System.Windows.Forms.Button()
        Me.ShiftMaxWorkNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.ShiftParamsChangeInfoLabel = New System.Windows.Forms.Label()
        Me.ShiftIdentifyCheckBox = New System.Windows.Forms.CheckBox()
        Me.ShiftInSoftwarePanel = New System.Windows.Forms.Panel()
        Me.VirtualMidnightTimeLabel = New System.Windows.Forms.Label()
        Me.VirtualMidnightTimeDateTimePicker = New System.Windows.Forms.DateTimePicker()
        Me.VirtualMidnightTimeInfoLabel = New System.Windows.Forms.Label()
        Me.TabsImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.AssociaTimbratureButton = New System.Windows.Forms.Button()
        Me.RecoverSecurityTimbsButton = New System.Windows.Forms.Button()
        Me.CompactDBButton = New System.Windows.Forms.Button()
        Me.ArchivePathLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.DataPathLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.ArchiveFolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.ToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.DBOpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.MainPanel.SuspendLayout()
        Me.ConfigTabs.SuspendLayout()
        Me.TermsTabPage.SuspendLayout()
        Me.DBTabPage.SuspendLayout()
        Me.AutoArchivePanel.SuspendLayout()
        CType(Me.AutoArchiveMonthsNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.OptionsTabPage.SuspendLayout()
        Me.ShiftTabPage.SuspendLayout()
        Me.ShiftExportTableLayoutPanel.SuspendLayout()
        Me.ShiftParamsGroupBox.SuspendLayout()
        CType(Me.ShiftMaxWorkNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ShiftInSoftwarePanel.SuspendLayout()
        Me.BottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'AutoDetectCheckBox
        '
        resources.ApplyResources(Me.AutoDetectCheckBox, "AutoDetectCheckBox")
        Me.AutoDetectCheckBox.Name = "AutoDetectCheckBox"
        Me.AutoDetectCheckBox.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label2.Name = "Label2"
        '
        'AutoSyncCheckBox
        '
        resources.ApplyResources(Me.AutoSyncCheckBox, "AutoSyncCheckBox")
        Me.AutoSyncCheckBox.Name = "AutoSyncCheckBox"
        Me.AutoSyncCheckBox.UseVisualStyleBackColor = True
        '
        'AutoExportCheckBox
        '
        resources.ApplyResources(Me.AutoExportCheckBox, "AutoExportCheckBox")
        Me.AutoExportCheckBox.Name = "AutoExportCheckBox"
        Me.AutoExportCheckBox.UseVisualStyleBackColor = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label3.Name = "Label3"
        '
        'ArchiveButton
        '
        resources.ApplyResources(Me.ArchiveButton, "ArchiveButton")
        Me.ArchiveButton.Name = "ArchiveButton"
        Me.ToolTips.SetToolTip(Me.ArchiveButton, resources.GetString("ArchiveButton.ToolTip"))
        Me.ArchiveButton.UseVisualStyleBackColor = True
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.ConfigTabs)
        resources.ApplyResources(Me.MainPanel, "MainPanel")
        Me.MainPanel.Name = "MainPanel"
        '
        'ConfigTabs
        '
        Me.ConfigTabs.Controls.Add(Me.TermsTabPage)
        Me.ConfigTabs.Controls.Add(Me.DBTabPage)
        Me.ConfigTabs.Controls.Add(Me.OptionsTabPage)
        Me.ConfigTabs.Controls.Add(Me.ShiftTabPage)
        resources.ApplyResources(Me.ConfigTabs, "ConfigTabs")
        Me.ConfigTabs.ImageList = Me.TabsImageList
        Me.ConfigTabs.Name = "ConfigTabs"
        Me.ConfigTabs.SelectedIndex = 0
        '
        'TermsTabPage
        '
        Me.TermsTabPage.Controls.Add(Me.CheckAndSetInstallationIDLabel)
        Me.TermsTabPage.Controls.Add(Me.CheckAndSetInstallationIDCheckBox)
        Me.TermsTabPage.Controls.Add(Me.TryToDetectMACAddressAgainButton)
        Me.TermsTabPage.Controls.Add(Me.EnableDHCPCheckBox)
        Me.TermsTabPage.Controls.Add(Me.Label14)
        Me.TermsTabPage.Controls.Add(Me.AutoDetectCheckBox)
        Me.TermsTabPage.Controls.Add(Me.Label1)
        Me.TermsTabPage.Controls.Add(Me.Label9)
        Me.TermsTabPage.Controls.Add(Me.AutoSyncCheckBox)
        Me.TermsTabPage.Controls.Add(Me.AllowOrphanTimbsCheckBox)
        Me.TermsTabPage.Controls.Add(Me.Label2)
        Me.TermsTabPage.Controls.Add(Me.AutoRefreshTermInfoCheckBox)
        Me.TermsTabPage.Controls.Add(Me.AutoRefreshTermInfoLabel)
        resources.ApplyResources(Me.TermsTabPage, "TermsTabPage")
        Me.TermsTabPage.Name = "TermsTabPage"
        Me.TermsTabPage.UseVisualStyleBackColor = True
        '
        'CheckAndSetInstallationIDLabel
        '
        resources.ApplyResources(Me.CheckAndSetInstallationIDLabel, "CheckAndSetInstallationIDLabel")
        Me.CheckAndSetInstallationIDLabel.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.CheckAndSetInstallationIDLabel.Name = "CheckAndSetInstallationIDLabel"
        '
        'CheckAndSetInstallationIDCheckBox
        '
        resources.ApplyResources(Me.CheckAndSetInstallationIDCheckBox, "CheckAndSetInstallationIDCheckBox")
        Me.CheckAndSetInstallationIDCheckBox.Checked = True
        Me.CheckAndSetInstallationIDCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckAndSetInstallationIDCheckBox.Name = "CheckAndSetInstallationIDCheckBox"
        Me.CheckAndSetInstallationIDCheckBox.UseVisualStyleBackColor = True
        '
        'TryToDetectMACAddressAgainButton
        '
        resources.ApplyResources(Me.TryToDetectMACAddressAgainButton, "TryToDetectMACAddressAgainButton")
        Me.TryToDetectMACAddressAgainButton.Name = "TryToDetectMACAddressAgainButton"
        Me.TryToDetectMACAddressAgainButton.UseVisualStyleBackColor = True
        '
        'EnableDHCPCheckBox
        '
        resources.ApplyResources(Me.EnableDHCPCheckBox, "EnableDHCPCheckBox")
        Me.EnableDHCPCheckBox.Name = "EnableDHCPCheckBox"
        Me.EnableDHCPCheckBox.UseVisualStyleBackColor = True
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label14.Name = "Label14"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label9.Name = "Label9"
        '
        'AllowOrphanTimbsCheckBox
        '
        resources.ApplyResources(Me.AllowOrphanTimbsCheckBox, "AllowOrphanTimbsCheckBox")
        Me.AllowOrphanTimbsCheckBox.Checked = True
        Me.AllowOrphanTimbsCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AllowOrphanTimbsCheckBox.Name = "AllowOrphanTimbsCheckBox"
        Me.AllowOrphanTimbsCheckBox.UseVisualStyleBackColor = True
        '
        'AutoRefreshTermInfoCheckBox
        '
        resources.ApplyResources(Me.AutoRefreshTermInfoCheckBox, "AutoRefreshTermInfoCheckBox")
        Me.AutoRefreshTermInfoCheckBox.Name = "AutoRefreshTermInfoCheckBox"
        Me.AutoRefreshTermInfoCheckBox.UseVisualStyleBackColor = True
        '
        'AutoRefreshTermInfoLabel
        '
        resources.ApplyResources(Me.AutoRefreshTermInfoLabel, "AutoRefreshTermInfoLabel")
        Me.AutoRefreshTermInfoLabel.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.AutoRefreshTermInfoLabel.Name = "AutoRefreshTermInfoLabel"
        '
        'DBTabPage
        '
        Me.DBTabPage.Controls.Add(Me.DBFilePathBrowseButton)
        Me.DBTabPage.Controls.Add(Me.DBFilePathTextBox)
        Me.DBTabPage.Controls.Add(Me.NetworkPCRadioButton)
        Me.DBTabPage.Controls.Add(Me.LocalPCRadioButton)
        Me.DBTabPage.Controls.Add(Me.Label11)
        Me.DBTabPage.Controls.Add(Me.AutoExportCheckBox)
        Me.DBTabPage.Controls.Add(Me.Label3)
        Me.DBTabPage.Controls.Add(Me.ArchivePathLabel)
        Me.DBTabPage.Controls.Add(Me.ArchivePathTextBox)
        Me.DBTabPage.Controls.Add(Me.Label4)
        Me.DBTabPage.Controls.Add(Me.ArchivePathBrowseButton)
        Me.DBTabPage.Controls.Add(Me.AutoArchiveCheckBox)
        Me.DBTabPage.Controls.Add(Me.Label5)
        Me.DBTabPage.Controls.Add(Me.AutoArchivePanel)
        Me.DBTabPage.Controls.Add(Me.AutoBackupLabel)
        Me.DBTabPage.Controls.Add(Me.AutoBackupCheckBox)
        resources.ApplyResources(Me.DBTabPage, "DBTabPage")
        Me.DBTabPage.Name = "DBTabPage"
        Me.DBTabPage.UseVisualStyleBackColor = True
        '
        'DBFilePathBrowseButton
        '
        resources.ApplyResources(Me.DBFilePathBrowseButton, "DBFilePathBrowseButton")
        Me.DBFilePathBrowseButton.Image = My.Resources.Resources.OpenFolder16
        Me.DBFilePathBrowseButton.Name = "DBFilePathBrowseButton"
        Me.ToolTips.SetToolTip(Me.DBFilePathBrowseButton, resources.GetString("DBFilePathBrowseButton.ToolTip"))
        Me.DBFilePathBrowseButton.UseVisualStyleBackColor = True
        '
        'DBFilePathTextBox
        '
        resources.ApplyResources(Me.DBFilePathTextBox, "DBFilePathTextBox")
        Me.DBFilePathTextBox.Name = "DBFilePathTextBox"
        Me.DBFilePathTextBox.ReadOnly = True
        '
        'NetworkPCRadioButton
        '
        resources.ApplyResources(Me.NetworkPCRadioButton, "NetworkPCRadioButton")
        Me.NetworkPCRadioButton.Name = "NetworkPCRadioButton"
        Me.NetworkPCRadioButton.UseVisualStyleBackColor = True
        '
        'LocalPCRadioButton
        '
        resources.ApplyResources(Me.LocalPCRadioButton, "LocalPCRadioButton")
        Me.LocalPCRadioButton.Checked = True
        Me.LocalPCRadioButton.Name = "LocalPCRadioButton"
        Me.LocalPCRadioButton.TabStop = True
        Me.LocalPCRadioButton.UseVisualStyleBackColor = True
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'ArchivePathLabel
        '
        resources.ApplyResources(Me.ArchivePathLabel, "ArchivePathLabel")
        Me.ArchivePathLabel.Name = "ArchivePathLabel"
        '
        'ArchivePathTextBox
        '
        resources.ApplyResources(Me.ArchivePathTextBox, "ArchivePathTextBox")
        Me.ArchivePathTextBox.Name = "ArchivePathTextBox"
        Me.ArchivePathTextBox.ReadOnly = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label4.Name = "Label4"
        '
        'ArchivePathBrowseButton
        '
        resources.ApplyResources(Me.ArchivePathBrowseButton, "ArchivePathBrowseButton")
        Me.ArchivePathBrowseButton.Image = My.Resources.Resources.OpenFolder16
        Me.ArchivePathBrowseButton.Name = "ArchivePathBrowseButton"
        Me.ToolTips.SetToolTip(Me.ArchivePathBrowseButton, resources.GetString("ArchivePathBrowseButton.ToolTip"))
        Me.ArchivePathBrowseButton.UseVisualStyleBackColor = True
        '
        'AutoArchiveCheckBox
        '
        resources.ApplyResources(Me.AutoArchiveCheckBox, "AutoArchiveCheckBox")
        Me.AutoArchiveCheckBox.Checked = True
        Me.AutoArchiveCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AutoArchiveCheckBox.Name = "AutoArchiveCheckBox"
        Me.AutoArchiveCheckBox.UseVisualStyleBackColor = True
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label5.Name = "Label5"
        '
        'AutoArchivePanel
        '
        resources.ApplyResources(Me.AutoArchivePanel, "AutoArchivePanel")
        Me.AutoArchivePanel.Controls.Add(Me.Label7)
        Me.AutoArchivePanel.Controls.Add(Me.AutoArchiveMonthsNumericUpDown)
        Me.AutoArchivePanel.Controls.Add(Me.Label6)
        Me.AutoArchivePanel.Name = "AutoArchivePanel"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label7.Name = "Label7"
        '
        'AutoArchiveMonthsNumericUpDown
        '
        resources.ApplyResources(Me.AutoArchiveMonthsNumericUpDown, "AutoArchiveMonthsNumericUpDown")
        Me.AutoArchiveMonthsNumericUpDown.Maximum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.AutoArchiveMonthsNumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.AutoArchiveMonthsNumericUpDown.Name = "AutoArchiveMonthsNumericUpDown"
        Me.AutoArchiveMonthsNumericUpDown.Value = New Decimal(New Integer() {12, 0, 0, 0})
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'AutoBackupLabel
        '
        resources.ApplyResources(Me.AutoBackupLabel, "AutoBackupLabel")
        Me.AutoBackupLabel.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.AutoBackupLabel.Name = "AutoBackupLabel"
        '
        'AutoBackupCheckBox
        '
        resources.ApplyResources(Me.AutoBackupCheckBox, "AutoBackupCheckBox")
        Me.AutoBackupCheckBox.Checked = True
        Me.AutoBackupCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AutoBackupCheckBox.Name = "AutoBackupCheckBox"
        Me.AutoBackupCheckBox.UseVisualStyleBackColor = True
        '
        'OptionsTabPage
        '
        Me.OptionsTabPage.Controls.Add(Me.ShowAdvancedControlsCheckBox)
        Me.OptionsTabPage.Controls.Add(Me.ShowAdvancedControlsLabel)
        Me.OptionsTabPage.Controls.Add(Me.RestartRequiredLabel)
        Me.OptionsTabPage.Controls.Add(Me.Label13)
        Me.OptionsTabPage.Controls.Add(Me.LanguageComboBox)
        Me.OptionsTabPage.Controls.Add(Me.LanguageLabel)
        Me.OptionsTabPage.Controls.Add(Me.PenDriveAutoDetectCheckBox)
        Me.OptionsTabPage.Controls.Add(Me.CheckUpdatesAtStartupCheckBox)
        Me.OptionsTabPage.Controls.Add(Me.CheckUpdatesAtStartupLabel)
        Me.OptionsTabPage.Controls.Add(Me.Label10)
        Me.OptionsTabPage.Controls.Add(Me.Label8)
        Me.OptionsTabPage.Controls.Add(Me.ShowWorkcodeTimbsCheckBox)
        Me.OptionsTabPage.Controls.Add(Me.ShowDownloadExceptionsCheckBox)
        Me.OptionsTabPage.Controls.Add(Me.ShowDownloadExceptionsLabel)
        resources.ApplyResources(Me.OptionsTabPage, "OptionsTabPage")
        Me.OptionsTabPage.Name = "OptionsTabPage"
        Me.OptionsTabPage.UseVisualStyleBackColor = True
        '
        'ShowAdvancedControlsCheckBox
        '
        resources.ApplyResources(Me.ShowAdvancedControlsCheckBox, "ShowAdvancedControlsCheckBox")
        Me.ShowAdvancedControlsCheckBox.Name = "ShowAdvancedControlsCheckBox"
        Me.ShowAdvancedControlsCheckBox.UseVisualStyleBackColor = True
        '
        'ShowAdvancedControlsLabel
        '
        resources.ApplyResources(Me.ShowAdvancedControlsLabel, "ShowAdvancedControlsLabel")
        Me.ShowAdvancedControlsLabel.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.ShowAdvancedControlsLabel.Name = "ShowAdvancedControlsLabel"
        '
        'RestartRequiredLabel
        '
        Me.RestartRequiredLabel.BackColor = System.Drawing.Color.Yellow
        Me.RestartRequiredLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.RestartRequiredLabel, "RestartRequiredLabel")
        Me.RestartRequiredLabel.Name = "RestartRequiredLabel"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label13.Name = "Label13"
        '
        'LanguageComboBox
        '
        Me.LanguageComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LanguageComboBox.FormattingEnabled = True
        resources.ApplyResources(Me.LanguageComboBox, "LanguageComboBox")
        Me.LanguageComboBox.Name = "LanguageComboBox"
        '
        'LanguageLabel
        '
        resources.ApplyResources(Me.LanguageLabel, "LanguageLabel")
        Me.LanguageLabel.Name = "LanguageLabel"
        '
        'PenDriveAutoDetectCheckBox
        '
        resources.ApplyResources(Me.PenDriveAutoDetectCheckBox, "PenDriveAutoDetectCheckBox")
        Me.PenDriveAutoDetectCheckBox.Name = "PenDriveAutoDetectCheckBox"
        Me.PenDriveAutoDetectCheckBox.UseVisualStyleBackColor = True
        '
        'CheckUpdatesAtStartupCheckBox
        '
        resources.ApplyResources(Me.CheckUpdatesAtStartupCheckBox, "CheckUpdatesAtStartupCheckBox")
        Me.CheckUpdatesAtStartupCheckBox.Name = "CheckUpdatesAtStartupCheckBox"
        Me.CheckUpdatesAtStartupCheckBox.UseVisualStyleBackColor = True
        '
        'CheckUpdatesAtStartupLabel
        '
        resources.ApplyResources(Me.CheckUpdatesAtStartupLabel, "CheckUpdatesAtStartupLabel")
        Me.CheckUpdatesAtStartupLabel.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.CheckUpdatesAtStartupLabel.Name = "CheckUpdatesAtStartupLabel"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label10.Name = "Label10"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label8.Name = "Label8"
        '
        'ShowWorkcodeTimbsCheckBox
        '
        resources.ApplyResources(Me.ShowWorkcodeTimbsCheckBox, "ShowWorkcodeTimbsCheckBox")
        Me.ShowWorkcodeTimbsCheckBox.Name = "ShowWorkcodeTimbsCheckBox"
        Me.ShowWorkcodeTimbsCheckBox.UseVisualStyleBackColor = True
        '
        'ShowDownloadExceptionsCheckBox
        '
        resources.ApplyResources(Me.ShowDownloadExceptionsCheckBox, "ShowDownloadExceptionsCheckBox")
        Me.ShowDownloadExceptionsCheckBox.Name = "ShowDownloadExceptionsCheckBox"
        Me.ShowDownloadExceptionsCheckBox.UseVisualStyleBackColor = True
        '
        'ShowDownloadExceptionsLabel
        '
        resources.ApplyResources(Me.ShowDownloadExceptionsLabel, "ShowDownloadExceptionsLabel")
        Me.ShowDownloadExceptionsLabel.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.ShowDownloadExceptionsLabel.Name = "ShowDownloadExceptionsLabel"
        '
        'ShiftTabPage
        '
        Me.ShiftTabPage.Controls.Add(Me.ShiftExportTableLayoutPanel)
        Me.ShiftTabPage.Controls.Add(Me.ShiftInSoftwarePanel)
        resources.ApplyResources(Me.ShiftTabPage, "ShiftTabPage")
        Me.ShiftTabPage.Name = "ShiftTabPage"
        Me.ShiftTabPage.UseVisualStyleBackColor = True
        '
        'ShiftExportTableLayoutPanel
        '
        resources.ApplyResources(Me.ShiftExportTableLayoutPanel, "ShiftExportTableLayoutPanel")
        Me.ShiftExportTableLayoutPanel.Controls.Add(Me.ShitInfoLabel, 0, 0)
        Me.ShiftExportTableLayoutPanel.Controls.Add(Me.ShiftParamsGroupBox, 0, 2)
        Me.ShiftExportTableLayoutPanel.Controls.Add(Me.ShiftIdentifyCheckBox, 0, 1)
        Me.ShiftExportTableLayoutPanel.Name = "ShiftExportTableLayoutPanel"
        '
        'ShitInfoLabel
        '
        Me.ShitInfoLabel.BackColor = System.Drawing.SystemColors.ActiveCaption
        resources.ApplyResources(Me.ShitInfoLabel, "ShitInfoLabel")
        Me.ShitInfoLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.ShitInfoLabel.Name = "ShitInfoLabel"
        '
        'ShiftParamsGroupBox
        '
        Me.ShiftParamsGroupBox.Controls.Add(Me.ShiftElabButton)
        Me.ShiftParamsGroupBox.Controls.Add(Me.ShiftMaxWorkNumericUpDown)
        Me.ShiftParamsGroupBox.Controls.Add(Me.Label12)
        Me.ShiftParamsGroupBox.Controls.Add(Me.ShiftParamsChangeInfoLabel)
        resources.ApplyResources(Me.ShiftParamsGroupBox, "ShiftParamsGroupBox")
        Me.ShiftParamsGroupBox.Name = "ShiftParamsGroupBox"
        Me.ShiftParamsGroupBox.TabStop = False
        '
        'ShiftElabButton
        '
        resources.ApplyResources(Me.ShiftElabButton, "ShiftElabButton")
        Me.ShiftElabButton.Name = "ShiftElabButton"
        Me.ToolTips.SetToolTip(Me.ShiftElabButton, resources.GetString("ShiftElabButton.ToolTip"))
        Me.ShiftElabButton.UseVisualStyleBackColor = True
        '
        'ShiftMaxWorkNumericUpDown
        '
        Me.ShiftMaxWorkNumericUpDown.DecimalPlaces = 1
        Me.ShiftMaxWorkNumericUpDown.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        resources.ApplyResources(Me.ShiftMaxWorkNumericUpDown, "ShiftMaxWorkNumericUpDown")
        Me.ShiftMaxWorkNumericUpDown.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.ShiftMaxWorkNumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.ShiftMaxWorkNumericUpDown.Name = "ShiftMaxWorkNumericUpDown"
        Me.ToolTips.SetToolTip(Me.ShiftMaxWorkNumericUpDown, resources.GetString("ShiftMaxWorkNumericUpDown.ToolTip"))
        Me.ShiftMaxWorkNumericUpDown.Value = New Decimal(New Integer() {12, 0, 0, 0})
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'ShiftParamsChangeInfoLabel
        '
        Me.ShiftParamsChangeInfoLabel.BackColor = System.Drawing.SystemColors.Info
        resources.ApplyResources(Me.ShiftParamsChangeInfoLabel, "ShiftParamsChangeInfoLabel")
        Me.ShiftParamsChangeInfoLabel.ForeColor = System.Drawing.SystemColors.InfoText
        Me.ShiftParamsChangeInfoLabel.Name = "ShiftParamsChangeInfoLabel"
        Me.ToolTips.SetToolTip(Me.ShiftParamsChangeInfoLabel, resources.GetString("ShiftParamsChangeInfoLabel.ToolTip"))
        '
        'ShiftIdentifyCheckBox
        '
        resources.ApplyResources(Me.ShiftIdentifyCheckBox, "ShiftIdentifyCheckBox")
        Me.ShiftIdentifyCheckBox.Name = "ShiftIdentifyCheckBox"
        Me.ToolTips.SetToolTip(Me.ShiftIdentifyCheckBox, resources.GetString("ShiftIdentifyCheckBox.ToolTip"))
        Me.ShiftIdentifyCheckBox.UseVisualStyleBackColor = True
        '
        'ShiftInSoftwarePanel
        '
        Me.ShiftInSoftwarePanel.Controls.Add(Me.VirtualMidnightTimeLabel)
        Me.ShiftInSoftwarePanel.Controls.Add(Me.VirtualMidnightTimeDateTimePicker)
        Me.ShiftInSoftwarePanel.Controls.Add(Me.VirtualMidnightTimeInfoLabel)
        resources.ApplyResources(Me.ShiftInSoftwarePanel, "ShiftInSoftwarePanel")
        Me.ShiftInSoftwarePanel.Name = "ShiftInSoftwarePanel"
        '
        'VirtualMidnightTimeLabel
        '
        resources.ApplyResources(Me.VirtualMidnightTimeLabel, "VirtualMidnightTimeLabel")
        Me.VirtualMidnightTimeLabel.Name = "VirtualMidnightTimeLabel"
        '
        'VirtualMidnightTimeDateTimePicker
        '
        resources.ApplyResources(Me.VirtualMidnightTimeDateTimePicker, "VirtualMidnightTimeDateTimePicker")
        Me.VirtualMidnightTimeDateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.VirtualMidnightTimeDateTimePicker.Name = "VirtualMidnightTimeDateTimePicker"
        Me.VirtualMidnightTimeDateTimePicker.ShowUpDown = True
        Me.VirtualMidnightTimeDateTimePicker.Value = New Date(2022, 6, 15, 0, 0, 0, 0)
        '
        'VirtualMidnightTimeInfoLabel
        '
        resources.ApplyResources(Me.VirtualMidnightTimeInfoLabel, "VirtualMidnightTimeInfoLabel")
        Me.VirtualMidnightTimeInfoLabel.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.VirtualMidnightTimeInfoLabel.Name = "VirtualMidnightTimeInfoLabel"
        '
        'TabsImageList
        '
        Me.TabsImageList.ImageStream = CType(resources.GetObject("TabsImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TabsImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.TabsImageList.Images.SetKeyName(0, "Terminale")
        Me.TabsImageList.Images.SetKeyName(1, "DB")
        Me.TabsImageList.Images.SetKeyName(2, "Gears")
        Me.TabsImageList.Images.SetKeyName(3, "Clock")
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.AssociaTimbratureButton)
        Me.BottomPanel.Controls.Add(Me.RecoverSecurityTimbsButton)
        Me.BottomPanel.Controls.Add(Me.CompactDBButton)
        Me.BottomPanel.Controls.Add(Me.ArchivePathLinkLabel)
        Me.BottomPanel.Controls.Add(Me.DataPathLinkLabel)
        Me.BottomPanel.Controls.Add(Me.ArchiveButton)
        resources.ApplyResources(Me.BottomPanel, "BottomPanel")
        Me.BottomPanel.Name = "BottomPanel"
        '
        'AssociaTimbratureButton
        '
        resources.ApplyResources(Me.AssociaTimbratureButton, "AssociaTimbratureButton")
        Me.AssociaTimbratureButton.Name = "AssociaTimbratureButton"
        Me.ToolTips.SetToolTip(Me.AssociaTimbratureButton, resources.GetString("AssociaTimbratureButton.ToolTip"))
        Me.AssociaTimbratureButton.UseVisualStyleBackColor = True
        '
        'RecoverSecurityTimbsButton
        '
        resources.ApplyResources(Me.RecoverSecurityTimbsButton, "RecoverSecurityTimbsButton")
        Me.RecoverSecurityTimbsButton.Name = "RecoverSecurityTimbsButton"
        Me.ToolTips.SetToolTip(Me.RecoverSecurityTimbsButton, resources.GetString("RecoverSecurityTimbsButton.ToolTip"))
        Me.RecoverSecurityTimbsButton.UseVisualStyleBackColor = True
        '
        'CompactDBButton
        '
        resources.ApplyResources(Me.CompactDBButton, "CompactDBButton")
        Me.CompactDBButton.Name = "CompactDBButton"
        Me.ToolTips.SetToolTip(Me.CompactDBButton, resources.GetString("CompactDBButton.ToolTip"))
        Me.CompactDBButton.UseVisualStyleBackColor = True
        '
        'ArchivePathLinkLabel
        '
        resources.ApplyResources(Me.ArchivePathLinkLabel, "ArchivePathLinkLabel")
        Me.ArchivePathLinkLabel.Name = "ArchivePathLinkLabel"
        Me.ArchivePathLinkLabel.TabStop = True
        Me.ToolTips.SetToolTip(Me.ArchivePathLinkLabel, resources.GetString("ArchivePathLinkLabel.ToolTip"))
        '
        'DataPathLinkLabel
        '
        resources.ApplyResources(Me.DataPathLinkLabel, "DataPathLinkLabel")
        Me.DataPathLinkLabel.Name = "DataPathLinkLabel"
        Me.DataPathLinkLabel.TabStop = True
        Me.ToolTips.SetToolTip(Me.DataPathLinkLabel, resources.GetString("DataPathLinkLabel.ToolTip"))
        '
        'ArchiveFolderBrowserDialog
        '
        resources.ApplyResources(Me.ArchiveFolderBrowserDialog, "ArchiveFolderBrowserDialog")
        '
        'DBOpenFileDialog
        '
        Me.DBOpenFileDialog.CheckFileExists = False
        Me.DBOpenFileDialog.DefaultExt = "s3db"
        resources.ApplyResources(Me.DBOpenFileDialog, "DBOpenFileDialog")
        '
        'ConfigPanel
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MainPanel)
        Me.Controls.Add(Me.BottomPanel)
        Me.MainToolstripButtonName = "ConfigToolStripButton"
        Me.Name = "ConfigPanel"
        Me.Controls.SetChildIndex(Me.BottomPanel, 0)
        Me.Controls.SetChildIndex(Me.MainPanel, 0)
        Me.MainPanel.ResumeLayout(False)
        Me.ConfigTabs.ResumeLayout(False)
        Me.TermsTabPage.ResumeLayout(False)
        Me.TermsTabPage.PerformLayout()
        Me.DBTabPage.ResumeLayout(False)
        Me.DBTabPage.PerformLayout()
        Me.AutoArchivePanel.ResumeLayout(False)
        Me.AutoArchivePanel.PerformLayout()
        CType(Me.AutoArchiveMonthsNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.OptionsTabPage.ResumeLayout(False)
        Me.OptionsTabPage.PerformLayout()
        Me.ShiftTabPage.ResumeLayout(False)
        Me.ShiftExportTableLayoutPanel.ResumeLayout(False)
        Me.ShiftExportTableLayoutPanel.PerformLayout()
        Me.ShiftParamsGroupBox.ResumeLayout(False)
        Me.ShiftParamsGroupBox.PerformLayout()
        CType(Me.ShiftMaxWorkNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ShiftInSoftwarePanel.ResumeLayout(False)
        Me.ShiftInSoftwarePanel.PerformLayout()
        Me.BottomPanel.ResumeLayout(False)
        Me.BottomPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents AutoDetectCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents AutoSyncCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AutoExportCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ArchiveButton As System.Windows.Forms.Button
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents ArchivePathLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents DataPathLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents ArchivePathLabel As System.Windows.Forms.Label
    Friend WithEvents ArchivePathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ArchivePathBrowseButton As System.Windows.Forms.Button
    Friend WithEvents ArchiveFolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents AutoArchivePanel As System.Windows.Forms.Panel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents AutoArchiveMonthsNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents AutoArchiveCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AutoBackupLabel As System.Windows.Forms.Label
    Friend WithEvents AutoBackupCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AutoRefreshTermInfoLabel As System.Windows.Forms.Label
    Friend WithEvents AutoRefreshTermInfoCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CompactDBButton As System.Windows.Forms.Button
    Friend WithEvents ShowDownloadExceptionsLabel As System.Windows.Forms.Label
    Friend WithEvents ShowDownloadExceptionsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PenDriveAutoDetectCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents CheckUpdatesAtStartupLabel As System.Windows.Forms.Label
    Friend WithEvents CheckUpdatesAtStartupCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AssociaTimbratureButton As System.Windows.Forms.Button
    Friend WithEvents RecoverSecurityTimbsButton As System.Windows.Forms.Button
    Friend WithEvents ToolTips As System.Windows.Forms.ToolTip
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents AllowOrphanTimbsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ShowWorkcodeTimbsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ConfigTabs As System.Windows.Forms.TabControl
    Friend WithEvents TermsTabPage As System.Windows.Forms.TabPage
    Friend WithEvents DBTabPage As System.Windows.Forms.TabPage
    Friend WithEvents OptionsTabPage As System.Windows.Forms.TabPage
    Friend WithEvents TabsImageList As System.Windows.Forms.ImageList
    Friend WithEvents DBFilePathBrowseButton As System.Windows.Forms.Button
    Friend WithEvents DBFilePathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NetworkPCRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents LocalPCRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents DBOpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ShiftTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ShiftParamsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ShiftMaxWorkNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ShiftParamsChangeInfoLabel As System.Windows.Forms.Label
    Friend WithEvents ShiftIdentifyCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ShiftElabButton As System.Windows.Forms.Button
    Friend WithEvents ShiftExportTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LanguageComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents LanguageLabel As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents RestartRequiredLabel As System.Windows.Forms.Label
    Friend WithEvents EnableDHCPCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label14 As Label
    Friend WithEvents TryToDetectMACAddressAgainButton As Button
    Friend WithEvents ShowAdvancedControlsCheckBox As CheckBox
    Friend WithEvents ShowAdvancedControlsLabel As Label
    Friend WithEvents VirtualMidnightTimeInfoLabel As Label
    Friend WithEvents VirtualMidnightTimeLabel As Label
    Friend WithEvents VirtualMidnightTimeDateTimePicker As DateTimePicker
    Friend WithEvents ShitInfoLabel As Label
    Friend WithEvents ShiftInSoftwarePanel As Panel
    Friend WithEvents CheckAndSetInstallationIDLabel As Label
    Friend WithEvents CheckAndSetInstallationIDCheckBox As CheckBox
End Class
