<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TimbEditPanel
    Inherits Global.ZENMEFEN.PELLERIACom.PanelBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TimbEditPanel))
        Me.DipComboBox = New System.Windows.Forms.ComboBox()
        Me.ContentPanel = New System.Windows.Forms.Panel()
        Me.TopLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.TermComboBox = New System.Windows.Forms.ComboBox()
        Me.MonthCenterPanel = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.YearComboBox = New System.Windows.Forms.ComboBox()
        Me.NextMonthLabel = New System.Windows.Forms.Label()
        Me.MonthComboBox = New System.Windows.Forms.ComboBox()
        Me.PrevMonthLabel = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.MonthResetLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ArrotComboBox = New System.Windows.Forms.ComboBox()
        Me.WorkedDayValueLabel = New System.Windows.Forms.Label()
        Me.WorkedDayTitleLabel = New System.Windows.Forms.Label()
        Me.TotalTimeValueLabel = New System.Windows.Forms.Label()
        Me.TotalTimeTitleLabel = New System.Windows.Forms.Label()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.TopLayoutPanel.SuspendLayout()
        Me.MonthCenterPanel.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DipComboBox
        '
        Me.DipComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.DipComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        resources.ApplyResources(Me.DipComboBox, "DipComboBox")
        Me.DipComboBox.Name = "DipComboBox"
        Me.ToolTip.SetToolTip(Me.DipComboBox, resources.GetString("DipComboBox.ToolTip"))
        '
        'ContentPanel
        '
        resources.ApplyResources(Me.ContentPanel, "ContentPanel")
        Me.ContentPanel.Name = "ContentPanel"
        '
        'TopLayoutPanel
        '
        resources.ApplyResources(Me.TopLayoutPanel, "TopLayoutPanel")
        Me.TopLayoutPanel.Controls.Add(Me.TermComboBox, 0, 0)
        Me.TopLayoutPanel.Controls.Add(Me.DipComboBox, 0, 0)
        Me.TopLayoutPanel.Controls.Add(Me.MonthCenterPanel, 2, 0)
        Me.TopLayoutPanel.Name = "TopLayoutPanel"
        '
        'TermComboBox
        '
        Me.TermComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.TermComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        resources.ApplyResources(Me.TermComboBox, "TermComboBox")
        Me.TermComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TermComboBox.Name = "TermComboBox"
        Me.ToolTip.SetToolTip(Me.TermComboBox, resources.GetString("TermComboBox.ToolTip"))
        '
        'MonthCenterPanel
        '
        Me.MonthCenterPanel.Controls.Add(Me.TableLayoutPanel1)
        resources.ApplyResources(Me.MonthCenterPanel, "MonthCenterPanel")
        Me.MonthCenterPanel.Name = "MonthCenterPanel"
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.YearComboBox, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.NextMonthLabel, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.MonthComboBox, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.PrevMonthLabel, 0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'YearComboBox
        '
        resources.ApplyResources(Me.YearComboBox, "YearComboBox")
        Me.YearComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.YearComboBox.FormattingEnabled = True
        Me.YearComboBox.Name = "YearComboBox"
        Me.ToolTip.SetToolTip(Me.YearComboBox, resources.GetString("YearComboBox.ToolTip"))
        '
        'NextMonthLabel
        '
        Me.NextMonthLabel.Cursor = System.Windows.Forms.Cursors.Hand
        resources.ApplyResources(Me.NextMonthLabel, "NextMonthLabel")
        Me.NextMonthLabel.Image = My.Resources.Resources.ArrowRight32
        Me.NextMonthLabel.Name = "NextMonthLabel"
        Me.ToolTip.SetToolTip(Me.NextMonthLabel, resources.GetString("NextMonthLabel.ToolTip"))
        '
        'MonthComboBox
        '
        resources.ApplyResources(Me.MonthComboBox, "MonthComboBox")
        Me.MonthComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MonthComboBox.FormattingEnabled = True
        Me.MonthComboBox.Items.AddRange(New Object() {resources.GetString("MonthComboBox.Items"), resources.GetString("MonthComboBox.Items1"), resources.GetString("MonthComboBox.Items2"), resources.GetString("MonthComboBox.Items3"), resources.GetString("MonthComboBox.Items4"), resources.GetString("MonthComboBox.Items5"), resources.GetString("MonthComboBox.Items6"), resources.GetString("MonthComboBox.Items7"), resources.GetString("MonthComboBox.Items8"), resources.GetString("MonthComboBox.Items9"), resources.GetString("MonthComboBox.Items10"), resources.GetString("MonthComboBox.Items11")})
        Me.MonthComboBox.Name = "MonthComboBox"
        Me.ToolTip.SetToolTip(Me.MonthComboBox, resources.GetString("MonthComboBox.ToolTip"))
        '
        'PrevMonthLabel
        '
        Me.PrevMonthLabel.Cursor = System.Windows.Forms.Cursors.Hand
        resources.ApplyResources(Me.PrevMonthLabel, "PrevMonthLabel")
        Me.PrevMonthLabel.Image = My.Resources.Resources.ArrowLeft32
        Me.PrevMonthLabel.Name = "PrevMonthLabel"
        Me.ToolTip.SetToolTip(Me.PrevMonthLabel, resources.GetString("PrevMonthLabel.ToolTip"))
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Panel1.Controls.Add(Me.MonthResetLinkLabel)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.ArrotComboBox)
        Me.Panel1.Controls.Add(Me.WorkedDayValueLabel)
        Me.Panel1.Controls.Add(Me.WorkedDayTitleLabel)
        Me.Panel1.Controls.Add(Me.TotalTimeValueLabel)
        Me.Panel1.Controls.Add(Me.TotalTimeTitleLabel)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Panel1.Name = "Panel1"
        '
        'MonthResetLinkLabel
        '
        resources.ApplyResources(Me.MonthResetLinkLabel, "MonthResetLinkLabel")
        Me.MonthResetLinkLabel.Name = "MonthResetLinkLabel"
        Me.MonthResetLinkLabel.TabStop = True
        Me.ToolTip.SetToolTip(Me.MonthResetLinkLabel, resources.GetString("MonthResetLinkLabel.ToolTip"))
        Me.MonthResetLinkLabel.UseCompatibleTextRendering = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'ArrotComboBox
        '
        resources.ApplyResources(Me.ArrotComboBox, "ArrotComboBox")
        Me.ArrotComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ArrotComboBox.FormattingEnabled = True
        Me.ArrotComboBox.Name = "ArrotComboBox"
        Me.ToolTip.SetToolTip(Me.ArrotComboBox, resources.GetString("ArrotComboBox.ToolTip"))
        '
        'WorkedDayValueLabel
        '
        resources.ApplyResources(Me.WorkedDayValueLabel, "WorkedDayValueLabel")
        Me.WorkedDayValueLabel.Name = "WorkedDayValueLabel"
        Me.ToolTip.SetToolTip(Me.WorkedDayValueLabel, resources.GetString("WorkedDayValueLabel.ToolTip"))
        '
        'WorkedDayTitleLabel
        '
        resources.ApplyResources(Me.WorkedDayTitleLabel, "WorkedDayTitleLabel")
        Me.WorkedDayTitleLabel.Name = "WorkedDayTitleLabel"
        '
        'TotalTimeValueLabel
        '
        resources.ApplyResources(Me.TotalTimeValueLabel, "TotalTimeValueLabel")
        Me.TotalTimeValueLabel.Name = "TotalTimeValueLabel"
        Me.ToolTip.SetToolTip(Me.TotalTimeValueLabel, resources.GetString("TotalTimeValueLabel.ToolTip"))
        '
        'TotalTimeTitleLabel
        '
        resources.ApplyResources(Me.TotalTimeTitleLabel, "TotalTimeTitleLabel")
        Me.TotalTimeTitleLabel.Name = "TotalTimeTitleLabel"
        '
        'ToolTip
        '
        Me.ToolTip.IsBalloon = True
        Me.ToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip.ToolTipTitle = "Informazioni campo"
        '
        'TimbEditPanel
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.ContentPanel)
        Me.Controls.Add(Me.TopLayoutPanel)
        Me.Controls.Add(Me.Panel1)
        Me.MainToolstripButtonName = "TimbEditToolStripButton"
        Me.Name = "TimbEditPanel"
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.TopLayoutPanel, 0)
        Me.Controls.SetChildIndex(Me.ContentPanel, 0)
        Me.TopLayoutPanel.ResumeLayout(False)
        Me.MonthCenterPanel.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DipComboBox As ComboBox
    Friend WithEvents ContentPanel As Panel
    Friend WithEvents TopLayoutPanel As TableLayoutPanel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents TotalTimeValueLabel As Label
    Friend WithEvents TotalTimeTitleLabel As Label
    Friend WithEvents WorkedDayValueLabel As Label
    Friend WithEvents WorkedDayTitleLabel As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents ArrotComboBox As ComboBox
    Friend WithEvents MonthResetLinkLabel As LinkLabel
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents TermComboBox As ComboBox
    Friend WithEvents MonthCenterPanel As Panel
    Friend WithEvents PrevMonthLabel As Label
    Friend WithEvents YearComboBox As ComboBox
    Friend WithEvents NextMonthLabel As Label
    Friend WithEvents MonthComboBox As ComboBox
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
End Class
