<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WorkcodeDialog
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
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WorkcodeDialog))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.OKBtn = New System.Windows.Forms.Button()
        Me.UserPictureBox = New System.Windows.Forms.PictureBox()
        Me.CodeTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DescrTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ActiveCheckBox = New System.Windows.Forms.CheckBox()
        Me.NoWorkcodeInfoLabel = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        CType(Me.UserPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CancelBtn)
        Me.Panel1.Controls.Add(Me.OKBtn)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(93, 92)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(339, 55)
        Me.Panel1.TabIndex = 4
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelBtn.Image = Global.ZENMEFEN.PELLERIACom.My.Resources.Resources.Cancel32
        Me.CancelBtn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CancelBtn.Location = New System.Drawing.Point(212, 0)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(124, 52)
        Me.CancelBtn.TabIndex = 1
        Me.CancelBtn.Text = "Annulla"
        Me.CancelBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'OKBtn
        '
        Me.OKBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OKBtn.Image = Global.ZENMEFEN.PELLERIACom.My.Resources.Resources.Spunta32
        Me.OKBtn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.OKBtn.Location = New System.Drawing.Point(82, 0)
        Me.OKBtn.Name = "OKBtn"
        Me.OKBtn.Size = New System.Drawing.Size(124, 52)
        Me.OKBtn.TabIndex = 0
        Me.OKBtn.Text = "OK"
        Me.OKBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.OKBtn.UseVisualStyleBackColor = True
        '
        'UserPictureBox
        '
        Me.UserPictureBox.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.UserPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.UserPictureBox.Dock = System.Windows.Forms.DockStyle.Left
        Me.UserPictureBox.Image = CType(resources.GetObject("UserPictureBox.Image"), System.Drawing.Image)
        Me.UserPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.UserPictureBox.Name = "UserPictureBox"
        Me.UserPictureBox.Size = New System.Drawing.Size(93, 147)
        Me.UserPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.UserPictureBox.TabIndex = 14
        Me.UserPictureBox.TabStop = False
        '
        'CodeTextBox
        '
        Me.CodeTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CodeTextBox.Location = New System.Drawing.Point(177, 4)
        Me.CodeTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.CodeTextBox.MaxLength = 8
        Me.CodeTextBox.Name = "CodeTextBox"
        Me.CodeTextBox.Size = New System.Drawing.Size(86, 26)
        Me.CodeTextBox.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(98, 6)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 20)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Codice:"
        '
        'DescrTextBox
        '
        Me.DescrTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescrTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescrTextBox.Location = New System.Drawing.Point(177, 34)
        Me.DescrTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.DescrTextBox.MaxLength = 24
        Me.DescrTextBox.Name = "DescrTextBox"
        Me.DescrTextBox.Size = New System.Drawing.Size(254, 26)
        Me.DescrTextBox.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(98, 36)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Nome:"
        '
        'ActiveCheckBox
        '
        Me.ActiveCheckBox.AutoSize = True
        Me.ActiveCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActiveCheckBox.Location = New System.Drawing.Point(177, 64)
        Me.ActiveCheckBox.Margin = New System.Windows.Forms.Padding(2)
        Me.ActiveCheckBox.Name = "ActiveCheckBox"
        Me.ActiveCheckBox.Size = New System.Drawing.Size(68, 24)
        Me.ActiveCheckBox.TabIndex = 15
        Me.ActiveCheckBox.Text = "Attivo"
        Me.ActiveCheckBox.UseVisualStyleBackColor = True
        '
        'NoWorkcodeInfoLabel
        '
        Me.NoWorkcodeInfoLabel.AutoSize = True
        Me.NoWorkcodeInfoLabel.BackColor = System.Drawing.SystemColors.Info
        Me.NoWorkcodeInfoLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NoWorkcodeInfoLabel.ForeColor = System.Drawing.SystemColors.InfoText
        Me.NoWorkcodeInfoLabel.Location = New System.Drawing.Point(267, 7)
        Me.NoWorkcodeInfoLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.NoWorkcodeInfoLabel.Name = "NoWorkcodeInfoLabel"
        Me.NoWorkcodeInfoLabel.Size = New System.Drawing.Size(159, 20)
        Me.NoWorkcodeInfoLabel.TabIndex = 16
        Me.NoWorkcodeInfoLabel.Text = "0 = nessun workcode"
        '
        'WorkcodeDialog
        '
        Me.AcceptButton = Me.OKBtn
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(432, 147)
        Me.Controls.Add(Me.NoWorkcodeInfoLabel)
        Me.Controls.Add(Me.ActiveCheckBox)
        Me.Controls.Add(Me.CodeTextBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.DescrTextBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.UserPictureBox)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(448, 186)
        Me.Name = "WorkcodeDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Ordine di lavoro"
        Me.Panel1.ResumeLayout(False)
        CType(Me.UserPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents OKBtn As System.Windows.Forms.Button
    Friend WithEvents UserPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents CodeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DescrTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ActiveCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents NoWorkcodeInfoLabel As System.Windows.Forms.Label
End Class
