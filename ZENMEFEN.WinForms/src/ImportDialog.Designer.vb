<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportDialog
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportDialog))
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.PreviousButton = New System.Windows.Forms.Button()
        Me.NextButton = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel1DescriptionLabel = New System.Windows.Forms.Label()
        Me.Panel1TitleLabel = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ProfilesPanel = New System.Windows.Forms.Panel()
        Me.ProfileListBox = New System.Windows.Forms.ListBox()
        Me.ProfilesContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RinominaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EliminaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ProfilesBottomPanel = New System.Windows.Forms.Panel()
        Me.ProfileDeleteButton = New System.Windows.Forms.Button()
        Me.ProfileRenameButton = New System.Windows.Forms.Button()
        Me.Panel2TitleLabel = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.FilenameTextBox = New System.Windows.Forms.TextBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.FilePreviewDataGridView = New System.Windows.Forms.DataGridView()
        Me.DefinitionParamsPanel = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.IgnoreRowsErrorsCheckBox = New System.Windows.Forms.CheckBox()
        Me.SheetComboBox = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.HeaderPresentCheckBox = New System.Windows.Forms.CheckBox()
        Me.SkipRowsNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.HeaderRowNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.DefinitionHeaderParamsTitleLabel = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.BottomPanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.ProfilesPanel.SuspendLayout()
        Me.ProfilesContextMenuStrip.SuspendLayout()
        Me.ProfilesBottomPanel.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.FilePreviewDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DefinitionParamsPanel.SuspendLayout()
        Me.Panel6.SuspendLayout()
        CType(Me.SkipRowsNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HeaderRowNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.PreviousButton)
        Me.BottomPanel.Controls.Add(Me.NextButton)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(0, 408)
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.Size = New System.Drawing.Size(784, 53)
        Me.BottomPanel.TabIndex = 0
        '
        'PreviousButton
        '
        Me.PreviousButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PreviousButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PreviousButton.Image = My.Resources.Resources.Cancel16
        Me.PreviousButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.PreviousButton.Location = New System.Drawing.Point(564, 3)
        Me.PreviousButton.Name = "PreviousButton"
        Me.PreviousButton.Size = New System.Drawing.Size(101, 39)
        Me.PreviousButton.TabIndex = 1
        Me.PreviousButton.Text = "Annulla"
        Me.PreviousButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.PreviousButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.PreviousButton.UseVisualStyleBackColor = True
        '
        'NextButton
        '
        Me.NextButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NextButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NextButton.Image = My.Resources.Resources.ArrowRight24
        Me.NextButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.NextButton.Location = New System.Drawing.Point(671, 3)
        Me.NextButton.Name = "NextButton"
        Me.NextButton.Size = New System.Drawing.Size(101, 39)
        Me.NextButton.TabIndex = 0
        Me.NextButton.Text = "Avanti"
        Me.NextButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.NextButton.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.NextButton.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel1DescriptionLabel)
        Me.Panel1.Controls.Add(Me.Panel1TitleLabel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(784, 408)
        Me.Panel1.TabIndex = 1
        '
        'Panel1DescriptionLabel
        '
        Me.Panel1DescriptionLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1DescriptionLabel.Location = New System.Drawing.Point(0, 23)
        Me.Panel1DescriptionLabel.Name = "Panel1DescriptionLabel"
        Me.Panel1DescriptionLabel.Padding = New System.Windows.Forms.Padding(10)
        Me.Panel1DescriptionLabel.Size = New System.Drawing.Size(784, 385)
        Me.Panel1DescriptionLabel.TabIndex = 1
        Me.Panel1DescriptionLabel.Text = "Importazione guidata da file. In questa posizione verrà sostituito il testo con l" & _
    "a descrizione passata al costruttore che dovrà contenere un testo che descriva l'" & _
    "operazione in corso di completamento."
        Me.Panel1DescriptionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1TitleLabel
        '
        Me.Panel1TitleLabel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Panel1TitleLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1TitleLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1TitleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1TitleLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Panel1TitleLabel.Location = New System.Drawing.Point(0, 0)
        Me.Panel1TitleLabel.Name = "Panel1TitleLabel"
        Me.Panel1TitleLabel.Size = New System.Drawing.Size(784, 23)
        Me.Panel1TitleLabel.TabIndex = 0
        Me.Panel1TitleLabel.Text = "Passo 1: introduzione"
        Me.Panel1TitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ProfilesPanel)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.ProfilesBottomPanel)
        Me.Panel2.Controls.Add(Me.Panel2TitleLabel)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(784, 408)
        Me.Panel2.TabIndex = 2
        '
        'ProfilesPanel
        '
        Me.ProfilesPanel.Controls.Add(Me.ProfileListBox)
        Me.ProfilesPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProfilesPanel.Location = New System.Drawing.Point(0, 59)
        Me.ProfilesPanel.Name = "ProfilesPanel"
        Me.ProfilesPanel.Size = New System.Drawing.Size(784, 308)
        Me.ProfilesPanel.TabIndex = 6
        '
        'ProfileListBox
        '
        Me.ProfileListBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.ProfileListBox.ContextMenuStrip = Me.ProfilesContextMenuStrip
        Me.ProfileListBox.FormattingEnabled = True
        Me.ProfileListBox.Location = New System.Drawing.Point(209, 3)
        Me.ProfileListBox.Name = "ProfileListBox"
        Me.ProfileListBox.Size = New System.Drawing.Size(366, 290)
        Me.ProfileListBox.Sorted = True
        Me.ProfileListBox.TabIndex = 3
        '
        'ProfilesContextMenuStrip
        '
        Me.ProfilesContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RinominaToolStripMenuItem, Me.EliminaToolStripMenuItem})
        Me.ProfilesContextMenuStrip.Name = "ProfilesContextMenuStrip"
        Me.ProfilesContextMenuStrip.Size = New System.Drawing.Size(126, 48)
        '
        'RinominaToolStripMenuItem
        '
        Me.RinominaToolStripMenuItem.Enabled = False
        Me.RinominaToolStripMenuItem.Image = My.Resources.Resources.Edit16
        Me.RinominaToolStripMenuItem.Name = "RinominaToolStripMenuItem"
        Me.RinominaToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.RinominaToolStripMenuItem.Text = "Rinomina"
        '
        'EliminaToolStripMenuItem
        '
        Me.EliminaToolStripMenuItem.Enabled = False
        Me.EliminaToolStripMenuItem.Image = My.Resources.Resources.Remove16
        Me.EliminaToolStripMenuItem.Name = "EliminaToolStripMenuItem"
        Me.EliminaToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.EliminaToolStripMenuItem.Text = "Elimina"
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(784, 36)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Selezionare un profilo precedentemente configurato oppure crearne uno nuovo. In t" & _
    "al caso si avrà possibilità in seguito di nominarlo e salvarlo."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ProfilesBottomPanel
        '
        Me.ProfilesBottomPanel.Controls.Add(Me.ProfileDeleteButton)
        Me.ProfilesBottomPanel.Controls.Add(Me.ProfileRenameButton)
        Me.ProfilesBottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ProfilesBottomPanel.Location = New System.Drawing.Point(0, 367)
        Me.ProfilesBottomPanel.Name = "ProfilesBottomPanel"
        Me.ProfilesBottomPanel.Size = New System.Drawing.Size(784, 41)
        Me.ProfilesBottomPanel.TabIndex = 4
        '
        'ProfileDeleteButton
        '
        Me.ProfileDeleteButton.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ProfileDeleteButton.Enabled = False
        Me.ProfileDeleteButton.Image = My.Resources.Resources.Remove16
        Me.ProfileDeleteButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ProfileDeleteButton.Location = New System.Drawing.Point(389, 3)
        Me.ProfileDeleteButton.Name = "ProfileDeleteButton"
        Me.ProfileDeleteButton.Size = New System.Drawing.Size(122, 28)
        Me.ProfileDeleteButton.TabIndex = 2
        Me.ProfileDeleteButton.Text = "Elimina"
        Me.ProfileDeleteButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ProfileDeleteButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ProfileDeleteButton.UseVisualStyleBackColor = True
        '
        'ProfileRenameButton
        '
        Me.ProfileRenameButton.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ProfileRenameButton.Enabled = False
        Me.ProfileRenameButton.Image = My.Resources.Resources.Edit16
        Me.ProfileRenameButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ProfileRenameButton.Location = New System.Drawing.Point(261, 3)
        Me.ProfileRenameButton.Name = "ProfileRenameButton"
        Me.ProfileRenameButton.Size = New System.Drawing.Size(122, 28)
        Me.ProfileRenameButton.TabIndex = 1
        Me.ProfileRenameButton.Text = "Rinomina"
        Me.ProfileRenameButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ProfileRenameButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ProfileRenameButton.UseVisualStyleBackColor = True
        '
        'Panel2TitleLabel
        '
        Me.Panel2TitleLabel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Panel2TitleLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2TitleLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2TitleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel2TitleLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Panel2TitleLabel.Location = New System.Drawing.Point(0, 0)
        Me.Panel2TitleLabel.Name = "Panel2TitleLabel"
        Me.Panel2TitleLabel.Size = New System.Drawing.Size(784, 23)
        Me.Panel2TitleLabel.TabIndex = 1
        Me.Panel2TitleLabel.Text = "Passo 2: profilo importazione"
        Me.Panel2TitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Controls.Add(Me.BrowseButton)
        Me.Panel3.Controls.Add(Me.FilenameTextBox)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(784, 408)
        Me.Panel3.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Location = New System.Drawing.Point(0, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(784, 36)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Selezionare il file da importare. Assicurarsi che il file esista e non sia aperto" & _
    " da un altro software."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(784, 23)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Passo 3: file da importare"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BrowseButton
        '
        Me.BrowseButton.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.BrowseButton.Image = My.Resources.Resources.OpenFolder24
        Me.BrowseButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BrowseButton.Location = New System.Drawing.Point(661, 166)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(111, 42)
        Me.BrowseButton.TabIndex = 3
        Me.BrowseButton.Text = "Sfoglia..."
        Me.BrowseButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BrowseButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'FilenameTextBox
        '
        Me.FilenameTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilenameTextBox.Location = New System.Drawing.Point(12, 140)
        Me.FilenameTextBox.Name = "FilenameTextBox"
        Me.FilenameTextBox.Size = New System.Drawing.Size(760, 20)
        Me.FilenameTextBox.TabIndex = 2
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.FilePreviewDataGridView)
        Me.Panel4.Controls.Add(Me.DefinitionParamsPanel)
        Me.Panel4.Controls.Add(Me.Label4)
        Me.Panel4.Controls.Add(Me.Label5)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(784, 408)
        Me.Panel4.TabIndex = 3
        '
        'FilePreviewDataGridView
        '
        Me.FilePreviewDataGridView.AllowUserToAddRows = False
        Me.FilePreviewDataGridView.AllowUserToDeleteRows = False
        Me.FilePreviewDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.FilePreviewDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilePreviewDataGridView.Location = New System.Drawing.Point(0, 59)
        Me.FilePreviewDataGridView.Name = "FilePreviewDataGridView"
        Me.FilePreviewDataGridView.ReadOnly = True
        Me.FilePreviewDataGridView.Size = New System.Drawing.Size(784, 203)
        Me.FilePreviewDataGridView.TabIndex = 10
        '
        'DefinitionParamsPanel
        '
        Me.DefinitionParamsPanel.Controls.Add(Me.Panel6)
        Me.DefinitionParamsPanel.Controls.Add(Me.DefinitionHeaderParamsTitleLabel)
        Me.DefinitionParamsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DefinitionParamsPanel.Location = New System.Drawing.Point(0, 262)
        Me.DefinitionParamsPanel.Name = "DefinitionParamsPanel"
        Me.DefinitionParamsPanel.Size = New System.Drawing.Size(784, 146)
        Me.DefinitionParamsPanel.TabIndex = 11
        '
        'Panel6
        '
        Me.Panel6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.Panel6.Controls.Add(Me.Label9)
        Me.Panel6.Controls.Add(Me.Label8)
        Me.Panel6.Controls.Add(Me.Label6)
        Me.Panel6.Controls.Add(Me.IgnoreRowsErrorsCheckBox)
        Me.Panel6.Controls.Add(Me.SheetComboBox)
        Me.Panel6.Controls.Add(Me.Label7)
        Me.Panel6.Controls.Add(Me.HeaderPresentCheckBox)
        Me.Panel6.Controls.Add(Me.SkipRowsNumericUpDown)
        Me.Panel6.Controls.Add(Me.HeaderRowNumericUpDown)
        Me.Panel6.Location = New System.Drawing.Point(201, 26)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(383, 120)
        Me.Panel6.TabIndex = 8
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.LightGray
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.DarkGray
        Me.Label9.Location = New System.Drawing.Point(273, 61)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(100, 20)
        Me.Label9.TabIndex = 9
        Me.Label9.Text = "anteprima"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.LightBlue
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(273, 35)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(100, 20)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "anteprima"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 11)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(108, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Scheda da importare:"
        '
        'IgnoreRowsErrorsCheckBox
        '
        Me.IgnoreRowsErrorsCheckBox.AutoSize = True
        Me.IgnoreRowsErrorsCheckBox.Location = New System.Drawing.Point(6, 90)
        Me.IgnoreRowsErrorsCheckBox.Name = "IgnoreRowsErrorsCheckBox"
        Me.IgnoreRowsErrorsCheckBox.Size = New System.Drawing.Size(314, 17)
        Me.IgnoreRowsErrorsCheckBox.TabIndex = 7
        Me.IgnoreRowsErrorsCheckBox.Text = "Ignora righe con errori (continua ad importare le restanti righe)"
        Me.IgnoreRowsErrorsCheckBox.UseVisualStyleBackColor = True
        '
        'SheetComboBox
        '
        Me.SheetComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SheetComboBox.FormattingEnabled = True
        Me.SheetComboBox.Location = New System.Drawing.Point(128, 8)
        Me.SheetComboBox.Name = "SheetComboBox"
        Me.SheetComboBox.Size = New System.Drawing.Size(139, 21)
        Me.SheetComboBox.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(3, 63)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(180, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Non importare i dati dalle prime righe:"
        '
        'HeaderPresentCheckBox
        '
        Me.HeaderPresentCheckBox.AutoSize = True
        Me.HeaderPresentCheckBox.Checked = True
        Me.HeaderPresentCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.HeaderPresentCheckBox.Location = New System.Drawing.Point(6, 36)
        Me.HeaderPresentCheckBox.Name = "HeaderPresentCheckBox"
        Me.HeaderPresentCheckBox.Size = New System.Drawing.Size(180, 17)
        Me.HeaderPresentCheckBox.TabIndex = 3
        Me.HeaderPresentCheckBox.Text = "Nomi dei campi presenti alla riga:"
        Me.HeaderPresentCheckBox.UseVisualStyleBackColor = True
        '
        'SkipRowsNumericUpDown
        '
        Me.SkipRowsNumericUpDown.Location = New System.Drawing.Point(192, 61)
        Me.SkipRowsNumericUpDown.Name = "SkipRowsNumericUpDown"
        Me.SkipRowsNumericUpDown.Size = New System.Drawing.Size(75, 20)
        Me.SkipRowsNumericUpDown.TabIndex = 5
        Me.SkipRowsNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.SkipRowsNumericUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'HeaderRowNumericUpDown
        '
        Me.HeaderRowNumericUpDown.Location = New System.Drawing.Point(192, 35)
        Me.HeaderRowNumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.HeaderRowNumericUpDown.Name = "HeaderRowNumericUpDown"
        Me.HeaderRowNumericUpDown.Size = New System.Drawing.Size(75, 20)
        Me.HeaderRowNumericUpDown.TabIndex = 4
        Me.HeaderRowNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.HeaderRowNumericUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'DefinitionHeaderParamsTitleLabel
        '
        Me.DefinitionHeaderParamsTitleLabel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.DefinitionHeaderParamsTitleLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DefinitionHeaderParamsTitleLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.DefinitionHeaderParamsTitleLabel.Location = New System.Drawing.Point(0, 0)
        Me.DefinitionHeaderParamsTitleLabel.Name = "DefinitionHeaderParamsTitleLabel"
        Me.DefinitionHeaderParamsTitleLabel.Size = New System.Drawing.Size(784, 23)
        Me.DefinitionHeaderParamsTitleLabel.TabIndex = 2
        Me.DefinitionHeaderParamsTitleLabel.Text = "Parametri di importazione"
        Me.DefinitionHeaderParamsTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label4.Location = New System.Drawing.Point(0, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(784, 36)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Di seguito una anteprima del file selezionato. Scegliere le opzioni di importazio" & _
    "ne, in particolare per individuare la riga che contiene il nome dei campi, se pr" & _
    "esente."
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label5.Location = New System.Drawing.Point(0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(784, 23)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Passo 4: impostazioni di importazione"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel5
        '
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(784, 408)
        Me.Panel5.TabIndex = 4
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.Filter = "Tutti i files supportati (*.xlsx;*.csv)|*.xlsx;*.csv|File di Excel 2007 o superio" & _
    "re (*.xlsx)|*.xlsx|File CSV (*.csv)|*.csv"
        Me.OpenFileDialog.Title = "Seleziona il file da importare"
        '
        'ImportDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 461)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.BottomPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "ImportDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Importazione guidata"
        Me.BottomPanel.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ProfilesPanel.ResumeLayout(False)
        Me.ProfilesContextMenuStrip.ResumeLayout(False)
        Me.ProfilesBottomPanel.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        CType(Me.FilePreviewDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DefinitionParamsPanel.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        CType(Me.SkipRowsNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HeaderRowNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents NextButton As System.Windows.Forms.Button
    Friend WithEvents PreviousButton As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel1DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents Panel1TitleLabel As System.Windows.Forms.Label
    Friend WithEvents Panel2TitleLabel As System.Windows.Forms.Label
    Friend WithEvents ProfileListBox As System.Windows.Forms.ListBox
    Friend WithEvents ProfilesContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RinominaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EliminaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProfilesBottomPanel As System.Windows.Forms.Panel
    Friend WithEvents ProfileDeleteButton As System.Windows.Forms.Button
    Friend WithEvents ProfileRenameButton As System.Windows.Forms.Button
    Friend WithEvents ProfilesPanel As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents FilenameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FilePreviewDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents DefinitionParamsPanel As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents SkipRowsNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents HeaderRowNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents HeaderPresentCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DefinitionHeaderParamsTitleLabel As System.Windows.Forms.Label
    Friend WithEvents SheetComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents IgnoreRowsErrorsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
End Class
