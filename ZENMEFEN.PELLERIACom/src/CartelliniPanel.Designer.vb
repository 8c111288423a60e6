<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CartelliniPanel
    Inherits PanelBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CartelliniPanel))
        Dim ReportDataSource1 As Microsoft.Reporting.WinForms.ReportDataSource = New Microsoft.Reporting.WinForms.ReportDataSource()
        Me.MainSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.FlowLayoutScrollingPanel = New System.Windows.Forms.Panel()
        Me.FlowLayoutPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.UserPanel = New System.Windows.Forms.Panel()
        Me.UserComboBox = New System.Windows.Forms.ComboBox()
        Me.UserLabel = New System.Windows.Forms.Label()
        Me.GroupPanel = New System.Windows.Forms.Panel()
        Me.GroupComboBox = New System.Windows.Forms.ComboBox()
        Me.GroupLabel = New System.Windows.Forms.Label()
        Me.ShowFiredPanel = New System.Windows.Forms.Panel()
        Me.ShowFiredUsersCheckBox = New System.Windows.Forms.CheckBox()
        Me.MonthPanel = New System.Windows.Forms.Panel()
        Me.MonthComboBox = New System.Windows.Forms.ComboBox()
        Me.MonthLabel = New System.Windows.Forms.Label()
        Me.OrigTimbsPanel = New System.Windows.Forms.Panel()
        Me.OrigTimbsCheckBox = New System.Windows.Forms.CheckBox()
        Me.ArrotPanel = New System.Windows.Forms.Panel()
        Me.ArrotComboBox = New System.Windows.Forms.ComboBox()
        Me.ArrotLabel = New System.Windows.Forms.Label()
        Me.GroupByTermPanel = New System.Windows.Forms.Panel()
        Me.GroupByTermCheckBox = New System.Windows.Forms.CheckBox()
        Me.HideEmptyPanel = New System.Windows.Forms.Panel()
        Me.HideEmptyCheckBox = New System.Windows.Forms.CheckBox()
        Me.GenerateButton = New System.Windows.Forms.Button()
        Me.WaitPanel = New System.Windows.Forms.Panel()
        Me.WaitLabel = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ReportViewer = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.CartelliniProgressBar = New System.Windows.Forms.ProgressBar()
        Me.HorizontalSeparator = New ZENMEFEN.WinForms.HorizontalSeparator(Me.components)
        Me.BackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.ToolTips = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.MainSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainSplitContainer.Panel1.SuspendLayout()
        Me.MainSplitContainer.Panel2.SuspendLayout()
        Me.MainSplitContainer.SuspendLayout()
        Me.FlowLayoutScrollingPanel.SuspendLayout()
        Me.FlowLayoutPanel.SuspendLayout()
        Me.UserPanel.SuspendLayout()
        Me.GroupPanel.SuspendLayout()
        Me.ShowFiredPanel.SuspendLayout()
        Me.MonthPanel.SuspendLayout()
        Me.OrigTimbsPanel.SuspendLayout()
        Me.ArrotPanel.SuspendLayout()
        Me.GroupByTermPanel.SuspendLayout()
        Me.HideEmptyPanel.SuspendLayout()
        Me.WaitPanel.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainSplitContainer
        '
        resources.ApplyResources(Me.MainSplitContainer, "MainSplitContainer")
        Me.MainSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.MainSplitContainer.Name = "MainSplitContainer"
        '
        'MainSplitContainer.Panel1
        '
        Me.MainSplitContainer.Panel1.Controls.Add(Me.FlowLayoutScrollingPanel)
        Me.MainSplitContainer.Panel1.Controls.Add(Me.GenerateButton)
        '
        'MainSplitContainer.Panel2
        '
        Me.MainSplitContainer.Panel2.Controls.Add(Me.WaitPanel)
        Me.MainSplitContainer.Panel2.Controls.Add(Me.ReportViewer)
        Me.MainSplitContainer.Panel2.Controls.Add(Me.CartelliniProgressBar)
        Me.MainSplitContainer.Panel2.Controls.Add(Me.HorizontalSeparator)
        '
        'FlowLayoutScrollingPanel
        '
        resources.ApplyResources(Me.FlowLayoutScrollingPanel, "FlowLayoutScrollingPanel")
        Me.FlowLayoutScrollingPanel.Controls.Add(Me.FlowLayoutPanel)
        Me.FlowLayoutScrollingPanel.Name = "FlowLayoutScrollingPanel"
        '
        'FlowLayoutPanel
        '
        resources.ApplyResources(Me.FlowLayoutPanel, "FlowLayoutPanel")
        Me.FlowLayoutPanel.Controls.Add(Me.UserPanel)
        Me.FlowLayoutPanel.Controls.Add(Me.GroupPanel)
        Me.FlowLayoutPanel.Controls.Add(Me.ShowFiredPanel)
        Me.FlowLayoutPanel.Controls.Add(Me.MonthPanel)
        Me.FlowLayoutPanel.Controls.Add(Me.OrigTimbsPanel)
        Me.FlowLayoutPanel.Controls.Add(Me.ArrotPanel)
        Me.FlowLayoutPanel.Controls.Add(Me.GroupByTermPanel)
        Me.FlowLayoutPanel.Controls.Add(Me.HideEmptyPanel)
        Me.FlowLayoutPanel.Name = "FlowLayoutPanel"
        '
        'UserPanel
        '
        Me.UserPanel.Controls.Add(Me.UserComboBox)
        Me.UserPanel.Controls.Add(Me.UserLabel)
        resources.ApplyResources(Me.UserPanel, "UserPanel")
        Me.UserPanel.Name = "UserPanel"
        '
        'UserComboBox
        '
        Me.UserComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.UserComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        resources.ApplyResources(Me.UserComboBox, "UserComboBox")
        Me.UserComboBox.FormattingEnabled = True
        Me.UserComboBox.Name = "UserComboBox"
        Me.ToolTips.SetToolTip(Me.UserComboBox, resources.GetString("UserComboBox.ToolTip"))
        '
        'UserLabel
        '
        resources.ApplyResources(Me.UserLabel, "UserLabel")
        Me.UserLabel.Name = "UserLabel"
        Me.ToolTips.SetToolTip(Me.UserLabel, resources.GetString("UserLabel.ToolTip"))
        '
        'GroupPanel
        '
        Me.GroupPanel.Controls.Add(Me.GroupComboBox)
        Me.GroupPanel.Controls.Add(Me.GroupLabel)
        resources.ApplyResources(Me.GroupPanel, "GroupPanel")
        Me.GroupPanel.Name = "GroupPanel"
        '
        'GroupComboBox
        '
        resources.ApplyResources(Me.GroupComboBox, "GroupComboBox")
        Me.GroupComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GroupComboBox.FormattingEnabled = True
        Me.GroupComboBox.Name = "GroupComboBox"
        Me.ToolTips.SetToolTip(Me.GroupComboBox, resources.GetString("GroupComboBox.ToolTip"))
        '
        'GroupLabel
        '
        resources.ApplyResources(Me.GroupLabel, "GroupLabel")
        Me.GroupLabel.Name = "GroupLabel"
        Me.ToolTips.SetToolTip(Me.GroupLabel, resources.GetString("GroupLabel.ToolTip"))
        '
        'ShowFiredPanel
        '
        Me.ShowFiredPanel.Controls.Add(Me.ShowFiredUsersCheckBox)
        resources.ApplyResources(Me.ShowFiredPanel, "ShowFiredPanel")
        Me.ShowFiredPanel.Name = "ShowFiredPanel"
        '
        'ShowFiredUsersCheckBox
        '
        resources.ApplyResources(Me.ShowFiredUsersCheckBox, "ShowFiredUsersCheckBox")
        Me.ShowFiredUsersCheckBox.Name = "ShowFiredUsersCheckBox"
        Me.ToolTips.SetToolTip(Me.ShowFiredUsersCheckBox, resources.GetString("ShowFiredUsersCheckBox.ToolTip"))
        Me.ShowFiredUsersCheckBox.UseVisualStyleBackColor = True
        '
        'MonthPanel
        '
        Me.MonthPanel.Controls.Add(Me.MonthComboBox)
        Me.MonthPanel.Controls.Add(Me.MonthLabel)
        resources.ApplyResources(Me.MonthPanel, "MonthPanel")
        Me.MonthPanel.Name = "MonthPanel"
        '
        'MonthComboBox
        '
        resources.ApplyResources(Me.MonthComboBox, "MonthComboBox")
        Me.MonthComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MonthComboBox.FormattingEnabled = True
        Me.MonthComboBox.Name = "MonthComboBox"
        Me.ToolTips.SetToolTip(Me.MonthComboBox, resources.GetString("MonthComboBox.ToolTip"))
        '
        'MonthLabel
        '
        resources.ApplyResources(Me.MonthLabel, "MonthLabel")
        Me.MonthLabel.Name = "MonthLabel"
        Me.ToolTips.SetToolTip(Me.MonthLabel, resources.GetString("MonthLabel.ToolTip"))
        '
        'OrigTimbsPanel
        '
        Me.OrigTimbsPanel.Controls.Add(Me.OrigTimbsCheckBox)
        resources.ApplyResources(Me.OrigTimbsPanel, "OrigTimbsPanel")
        Me.OrigTimbsPanel.Name = "OrigTimbsPanel"
        '
        'OrigTimbsCheckBox
        '
        resources.ApplyResources(Me.OrigTimbsCheckBox, "OrigTimbsCheckBox")
        Me.OrigTimbsCheckBox.Checked = True
        Me.OrigTimbsCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.OrigTimbsCheckBox.Name = "OrigTimbsCheckBox"
        Me.ToolTips.SetToolTip(Me.OrigTimbsCheckBox, resources.GetString("OrigTimbsCheckBox.ToolTip"))
        Me.OrigTimbsCheckBox.UseVisualStyleBackColor = True
        '
        'ArrotPanel
        '
        Me.ArrotPanel.Controls.Add(Me.ArrotComboBox)
        Me.ArrotPanel.Controls.Add(Me.ArrotLabel)
        resources.ApplyResources(Me.ArrotPanel, "ArrotPanel")
        Me.ArrotPanel.Name = "ArrotPanel"
        '
        'ArrotComboBox
        '
        resources.ApplyResources(Me.ArrotComboBox, "ArrotComboBox")
        Me.ArrotComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ArrotComboBox.FormattingEnabled = True
        Me.ArrotComboBox.Name = "ArrotComboBox"
        Me.ToolTips.SetToolTip(Me.ArrotComboBox, resources.GetString("ArrotComboBox.ToolTip"))
        '
        'ArrotLabel
        '
        resources.ApplyResources(Me.ArrotLabel, "ArrotLabel")
        Me.ArrotLabel.Name = "ArrotLabel"
        Me.ToolTips.SetToolTip(Me.ArrotLabel, resources.GetString("ArrotLabel.ToolTip"))
        '
        'GroupByTermPanel
        '
        Me.GroupByTermPanel.Controls.Add(Me.GroupByTermCheckBox)
        resources.ApplyResources(Me.GroupByTermPanel, "GroupByTermPanel")
        Me.GroupByTermPanel.Name = "GroupByTermPanel"
        '
        'GroupByTermCheckBox
        '
        resources.ApplyResources(Me.GroupByTermCheckBox, "GroupByTermCheckBox")
        Me.GroupByTermCheckBox.Name = "GroupByTermCheckBox"
        Me.ToolTips.SetToolTip(Me.GroupByTermCheckBox, resources.GetString("GroupByTermCheckBox.ToolTip"))
        Me.GroupByTermCheckBox.UseVisualStyleBackColor = True
        '
        'HideEmptyPanel
        '
        Me.HideEmptyPanel.Controls.Add(Me.HideEmptyCheckBox)
        resources.ApplyResources(Me.HideEmptyPanel, "HideEmptyPanel")
        Me.HideEmptyPanel.Name = "HideEmptyPanel"
        '
        'HideEmptyCheckBox
        '
        resources.ApplyResources(Me.HideEmptyCheckBox, "HideEmptyCheckBox")
        Me.HideEmptyCheckBox.Name = "HideEmptyCheckBox"
        Me.ToolTips.SetToolTip(Me.HideEmptyCheckBox, resources.GetString("HideEmptyCheckBox.ToolTip"))
        Me.HideEmptyCheckBox.UseVisualStyleBackColor = True
        '
        'GenerateButton
        '
        resources.ApplyResources(Me.GenerateButton, "GenerateButton")
        Me.GenerateButton.Image = My.Resources.Resources.Spunta32
        Me.GenerateButton.Name = "GenerateButton"
        Me.ToolTips.SetToolTip(Me.GenerateButton, resources.GetString("GenerateButton.ToolTip"))
        Me.GenerateButton.UseVisualStyleBackColor = True
        '
        'WaitPanel
        '
        resources.ApplyResources(Me.WaitPanel, "WaitPanel")
        Me.WaitPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.WaitPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.WaitPanel.Controls.Add(Me.WaitLabel)
        Me.WaitPanel.Controls.Add(Me.PictureBox1)
        Me.WaitPanel.Name = "WaitPanel"
        '
        'WaitLabel
        '
        resources.ApplyResources(Me.WaitLabel, "WaitLabel")
        Me.WaitLabel.Name = "WaitLabel"
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Image = My.Resources.Resources.LoadingAnimation
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'ReportViewer
        '
        resources.ApplyResources(Me.ReportViewer, "ReportViewer")
        ReportDataSource1.Name = "Cartellini"
        ReportDataSource1.Value = Nothing
        Me.ReportViewer.LocalReport.DataSources.Add(ReportDataSource1)
        Me.ReportViewer.LocalReport.EnableExternalImages = True
        Me.ReportViewer.LocalReport.EnableHyperlinks = True
        Me.ReportViewer.LocalReport.ReportEmbeddedResource = ""
        Me.ReportViewer.Name = "ReportViewer"
        Me.ReportViewer.ServerReport.BearerToken = Nothing
        Me.ReportViewer.ShowCredentialPrompts = False
        Me.ReportViewer.ShowDocumentMapButton = False
        Me.ReportViewer.ShowParameterPrompts = False
        Me.ReportViewer.ShowPromptAreaButton = False
        Me.ReportViewer.ShowRefreshButton = False
        Me.ReportViewer.ZoomMode = Microsoft.Reporting.WinForms.ZoomMode.PageWidth
        '
        'CartelliniProgressBar
        '
        resources.ApplyResources(Me.CartelliniProgressBar, "CartelliniProgressBar")
        Me.CartelliniProgressBar.Name = "CartelliniProgressBar"
        '
        'HorizontalSeparator
        '
        resources.ApplyResources(Me.HorizontalSeparator, "HorizontalSeparator")
        Me.HorizontalSeparator.Name = "HorizontalSeparator"
        '
        'BackgroundWorker
        '
        Me.BackgroundWorker.WorkerSupportsCancellation = True
        '
        'ToolTips
        '
        Me.ToolTips.IsBalloon = True
        Me.ToolTips.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTips.ToolTipTitle = "Informazioni"
        '
        'CartelliniPanel
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.MainSplitContainer)
        Me.MainToolstripButtonName = "CartelliniToolStripButton"
        Me.Name = "CartelliniPanel"
        Me.Controls.SetChildIndex(Me.MainSplitContainer, 0)
        Me.MainSplitContainer.Panel1.ResumeLayout(False)
        Me.MainSplitContainer.Panel2.ResumeLayout(False)
        CType(Me.MainSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainSplitContainer.ResumeLayout(False)
        Me.FlowLayoutScrollingPanel.ResumeLayout(False)
        Me.FlowLayoutScrollingPanel.PerformLayout()
        Me.FlowLayoutPanel.ResumeLayout(False)
        Me.UserPanel.ResumeLayout(False)
        Me.GroupPanel.ResumeLayout(False)
        Me.ShowFiredPanel.ResumeLayout(False)
        Me.ShowFiredPanel.PerformLayout()
        Me.MonthPanel.ResumeLayout(False)
        Me.OrigTimbsPanel.ResumeLayout(False)
        Me.OrigTimbsPanel.PerformLayout()
        Me.ArrotPanel.ResumeLayout(False)
        Me.GroupByTermPanel.ResumeLayout(False)
        Me.GroupByTermPanel.PerformLayout()
        Me.HideEmptyPanel.ResumeLayout(False)
        Me.HideEmptyPanel.PerformLayout()
        Me.WaitPanel.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents HorizontalSeparator As ZENMEFEN.WinForms.HorizontalSeparator
    Friend WithEvents ShowFiredUsersCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents UserComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents UserLabel As System.Windows.Forms.Label
    Friend WithEvents MonthComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents MonthLabel As System.Windows.Forms.Label
    Friend WithEvents GenerateButton As System.Windows.Forms.Button
    Friend WithEvents BackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents WaitPanel As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents WaitLabel As System.Windows.Forms.Label
    Friend WithEvents FlowLayoutPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents UserPanel As System.Windows.Forms.Panel
    Friend WithEvents MonthPanel As System.Windows.Forms.Panel
    Friend WithEvents OrigTimbsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ShowFiredPanel As System.Windows.Forms.Panel
    Friend WithEvents OrigTimbsPanel As System.Windows.Forms.Panel
    Friend WithEvents ArrotPanel As System.Windows.Forms.Panel
    Friend WithEvents ArrotComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ArrotLabel As System.Windows.Forms.Label
    Friend WithEvents GroupByTermPanel As System.Windows.Forms.Panel
    Friend WithEvents GroupByTermCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents HideEmptyPanel As System.Windows.Forms.Panel
    Friend WithEvents HideEmptyCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CartelliniProgressBar As System.Windows.Forms.ProgressBar
    Private WithEvents ReportViewer As Microsoft.Reporting.WinForms.ReportViewer
    Friend WithEvents FlowLayoutScrollingPanel As System.Windows.Forms.Panel
    Friend WithEvents ToolTips As System.Windows.Forms.ToolTip
    Friend WithEvents GroupPanel As System.Windows.Forms.Panel
    Friend WithEvents GroupComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents GroupLabel As System.Windows.Forms.Label

End Class
