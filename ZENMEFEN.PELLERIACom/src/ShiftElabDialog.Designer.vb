<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShiftElabDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShiftElabDialog))
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.OKBtn = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.UsersComboBox = New System.Windows.Forms.ComboBox()
        Me.PeriodAllRadioButton = New System.Windows.Forms.RadioButton()
        Me.PeriodDatesRadioButton = New System.Windows.Forms.RadioButton()
        Me.PeriodPanel = New System.Windows.Forms.Panel()
        Me.ToDateTimePicker = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FromDateTimePicker = New System.Windows.Forms.DateTimePicker()
        Me.ParamsPanel = New System.Windows.Forms.Panel()
        Me.StatusPanel = New System.Windows.Forms.Panel()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.BackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.BottomPanel.SuspendLayout()
        Me.PeriodPanel.SuspendLayout()
        Me.ParamsPanel.SuspendLayout()
        Me.StatusPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.CancelBtn)
        Me.BottomPanel.Controls.Add(Me.OKBtn)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(0, 233)
        Me.BottomPanel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.Size = New System.Drawing.Size(434, 68)
        Me.BottomPanel.TabIndex = 1
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Image = My.Resources.Resources.Cancel24
        Me.CancelBtn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CancelBtn.Location = New System.Drawing.Point(293, 9)
        Me.CancelBtn.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(136, 52)
        Me.CancelBtn.TabIndex = 1
        Me.CancelBtn.Text = "Annulla"
        Me.CancelBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'OKBtn
        '
        Me.OKBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKBtn.Image = My.Resources.Resources.Spunta24
        Me.OKBtn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.OKBtn.Location = New System.Drawing.Point(147, 9)
        Me.OKBtn.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.OKBtn.Name = "OKBtn"
        Me.OKBtn.Size = New System.Drawing.Size(136, 52)
        Me.OKBtn.TabIndex = 0
        Me.OKBtn.Text = "OK"
        Me.OKBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.OKBtn.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 16)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Dipendenti:"
        '
        'UsersComboBox
        '
        Me.UsersComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UsersComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UsersComboBox.FormattingEnabled = True
        Me.UsersComboBox.Location = New System.Drawing.Point(142, 11)
        Me.UsersComboBox.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.UsersComboBox.Name = "UsersComboBox"
        Me.UsersComboBox.Size = New System.Drawing.Size(282, 28)
        Me.UsersComboBox.TabIndex = 3
        '
        'PeriodAllRadioButton
        '
        Me.PeriodAllRadioButton.AutoSize = True
        Me.PeriodAllRadioButton.Checked = True
        Me.PeriodAllRadioButton.Location = New System.Drawing.Point(17, 65)
        Me.PeriodAllRadioButton.Name = "PeriodAllRadioButton"
        Me.PeriodAllRadioButton.Size = New System.Drawing.Size(116, 24)
        Me.PeriodAllRadioButton.TabIndex = 4
        Me.PeriodAllRadioButton.TabStop = True
        Me.PeriodAllRadioButton.Text = "Tutte le date"
        Me.PeriodAllRadioButton.UseVisualStyleBackColor = True
        '
        'PeriodDatesRadioButton
        '
        Me.PeriodDatesRadioButton.AutoSize = True
        Me.PeriodDatesRadioButton.Location = New System.Drawing.Point(17, 106)
        Me.PeriodDatesRadioButton.Name = "PeriodDatesRadioButton"
        Me.PeriodDatesRadioButton.Size = New System.Drawing.Size(85, 24)
        Me.PeriodDatesRadioButton.TabIndex = 5
        Me.PeriodDatesRadioButton.Text = "Periodo:"
        Me.PeriodDatesRadioButton.UseVisualStyleBackColor = True
        '
        'PeriodPanel
        '
        Me.PeriodPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PeriodPanel.Controls.Add(Me.ToDateTimePicker)
        Me.PeriodPanel.Controls.Add(Me.Label2)
        Me.PeriodPanel.Controls.Add(Me.FromDateTimePicker)
        Me.PeriodPanel.Enabled = False
        Me.PeriodPanel.Location = New System.Drawing.Point(142, 106)
        Me.PeriodPanel.Name = "PeriodPanel"
        Me.PeriodPanel.Size = New System.Drawing.Size(282, 28)
        Me.PeriodPanel.TabIndex = 6
        '
        'ToDateTimePicker
        '
        Me.ToDateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.ToDateTimePicker.Location = New System.Drawing.Point(154, 0)
        Me.ToDateTimePicker.Name = "ToDateTimePicker"
        Me.ToDateTimePicker.Size = New System.Drawing.Size(128, 26)
        Me.ToDateTimePicker.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(134, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(14, 20)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "-"
        '
        'FromDateTimePicker
        '
        Me.FromDateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.FromDateTimePicker.Location = New System.Drawing.Point(0, 0)
        Me.FromDateTimePicker.Name = "FromDateTimePicker"
        Me.FromDateTimePicker.Size = New System.Drawing.Size(128, 26)
        Me.FromDateTimePicker.TabIndex = 0
        '
        'ParamsPanel
        '
        Me.ParamsPanel.Controls.Add(Me.Label1)
        Me.ParamsPanel.Controls.Add(Me.PeriodPanel)
        Me.ParamsPanel.Controls.Add(Me.UsersComboBox)
        Me.ParamsPanel.Controls.Add(Me.PeriodDatesRadioButton)
        Me.ParamsPanel.Controls.Add(Me.PeriodAllRadioButton)
        Me.ParamsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ParamsPanel.Location = New System.Drawing.Point(0, 0)
        Me.ParamsPanel.Name = "ParamsPanel"
        Me.ParamsPanel.Size = New System.Drawing.Size(434, 148)
        Me.ParamsPanel.TabIndex = 7
        '
        'StatusPanel
        '
        Me.StatusPanel.Controls.Add(Me.StatusLabel)
        Me.StatusPanel.Controls.Add(Me.ProgressBar)
        Me.StatusPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.StatusPanel.Location = New System.Drawing.Point(0, 148)
        Me.StatusPanel.Name = "StatusPanel"
        Me.StatusPanel.Size = New System.Drawing.Size(434, 85)
        Me.StatusPanel.TabIndex = 2
        Me.StatusPanel.Visible = False
        '
        'StatusLabel
        '
        Me.StatusLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StatusLabel.Location = New System.Drawing.Point(8, 32)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(420, 50)
        Me.StatusLabel.TabIndex = 1
        Me.StatusLabel.Text = "Avvio operazione..."
        '
        'ProgressBar
        '
        Me.ProgressBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar.Location = New System.Drawing.Point(12, 6)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(412, 23)
        Me.ProgressBar.TabIndex = 0
        '
        'BackgroundWorker
        '
        Me.BackgroundWorker.WorkerReportsProgress = True
        Me.BackgroundWorker.WorkerSupportsCancellation = True
        '
        'ShiftElabDialog
        '
        Me.AcceptButton = Me.OKBtn
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(434, 301)
        Me.Controls.Add(Me.ParamsPanel)
        Me.Controls.Add(Me.StatusPanel)
        Me.Controls.Add(Me.BottomPanel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(450, 340)
        Me.Name = "ShiftElabDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Identificazione turno di lavoro"
        Me.BottomPanel.ResumeLayout(False)
        Me.PeriodPanel.ResumeLayout(False)
        Me.PeriodPanel.PerformLayout()
        Me.ParamsPanel.ResumeLayout(False)
        Me.ParamsPanel.PerformLayout()
        Me.StatusPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BottomPanel As Panel
    Friend WithEvents CancelBtn As Button
    Friend WithEvents OKBtn As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents UsersComboBox As ComboBox
    Friend WithEvents PeriodAllRadioButton As RadioButton
    Friend WithEvents PeriodDatesRadioButton As RadioButton
    Friend WithEvents PeriodPanel As Panel
    Friend WithEvents ToDateTimePicker As DateTimePicker
    Friend WithEvents Label2 As Label
    Friend WithEvents FromDateTimePicker As DateTimePicker
    Friend WithEvents ParamsPanel As Panel
    Friend WithEvents StatusPanel As Panel
    Friend WithEvents StatusLabel As Label
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents BackgroundWorker As System.ComponentModel.BackgroundWorker
End Class
