<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class _TouchInputBox
    Inherits TouchScreenDialog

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
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PromptLabel = New System.Windows.Forms.Label()
        Me.OKBtn = New System.Windows.Forms.Button()
        Me.TextBox = New ZENMEFEN.WinForms.TouchTextBox()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.TextBoxActivateTimer = New System.Windows.Forms.Timer(Me.components)
        Me.OnScreenKeyboardButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'PromptLabel
        '
        Me.PromptLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.PromptLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PromptLabel.Location = New System.Drawing.Point(2, 2)
        Me.PromptLabel.Name = "PromptLabel"
        Me.PromptLabel.Size = New System.Drawing.Size(537, 39)
        Me.PromptLabel.TabIndex = 0
        Me.PromptLabel.Text = "Prompt"
        '
        'OKBtn
        '
        Me.OKBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OKBtn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.OKBtn.Location = New System.Drawing.Point(186, 82)
        Me.OKBtn.Name = "OKBtn"
        Me.OKBtn.Size = New System.Drawing.Size(172, 60)
        Me.OKBtn.TabIndex = 1
        Me.OKBtn.Text = "OK"
        Me.OKBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.OKBtn.UseVisualStyleBackColor = True
        '
        'TextBox
        '
        Me.TextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox.Location = New System.Drawing.Point(7, 44)
        Me.TextBox.Name = "TextBox"
        Me.TextBox.Size = New System.Drawing.Size(529, 32)
        Me.TextBox.TabIndex = 2
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelBtn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CancelBtn.Location = New System.Drawing.Point(364, 82)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(172, 60)
        Me.CancelBtn.TabIndex = 3
        Me.CancelBtn.Text = "Annulla"
        Me.CancelBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'TextBoxActivateTimer
        '
        Me.TextBoxActivateTimer.Interval = 200
        '
        'OnScreenKeyboardButton
        '
        Me.OnScreenKeyboardButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.OnScreenKeyboardButton.Image = My.Resources.Resources.Keyboard32
        Me.OnScreenKeyboardButton.Location = New System.Drawing.Point(7, 82)
        Me.OnScreenKeyboardButton.Name = "OnScreenKeyboardButton"
        Me.OnScreenKeyboardButton.Size = New System.Drawing.Size(60, 60)
        Me.OnScreenKeyboardButton.TabIndex = 4
        Me.OnScreenKeyboardButton.UseVisualStyleBackColor = True
        '
        '_TouchInputBox
        '
        Me.AcceptButton = Me.OKBtn
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(541, 147)
        Me.Controls.Add(Me.OnScreenKeyboardButton)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.TextBox)
        Me.Controls.Add(Me.OKBtn)
        Me.Controls.Add(Me.PromptLabel)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "_TouchInputBox"
        Me.Text = "InputBox2"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PromptLabel As System.Windows.Forms.Label
    Friend WithEvents OKBtn As System.Windows.Forms.Button
    Friend WithEvents TextBox As ZENMEFEN.WinForms.TouchTextBox
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents TextBoxActivateTimer As System.Windows.Forms.Timer
    Friend WithEvents OnScreenKeyboardButton As System.Windows.Forms.Button
End Class
