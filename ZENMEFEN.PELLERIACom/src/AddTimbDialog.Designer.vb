<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddTimbDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AddTimbDialog))
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.TimbTimeDateTimePicker = New System.Windows.Forms.DateTimePicker()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.OKBtn = New System.Windows.Forms.Button()
        Me.VirtualMidnightInfoLabel = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TitleLabel
        '
        resources.ApplyResources(Me.TitleLabel, "TitleLabel")
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Tag = ""
        '
        'TimbTimeDateTimePicker
        '
        resources.ApplyResources(Me.TimbTimeDateTimePicker, "TimbTimeDateTimePicker")
        Me.TimbTimeDateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.TimbTimeDateTimePicker.Name = "TimbTimeDateTimePicker"
        Me.TimbTimeDateTimePicker.ShowUpDown = True
        Me.TimbTimeDateTimePicker.Value = New Date(2014, 4, 1, 0, 0, 0, 0)
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.CancelBtn)
        Me.Panel1.Controls.Add(Me.OKBtn)
        Me.Panel1.Name = "Panel1"
        '
        'CancelBtn
        '
        resources.ApplyResources(Me.CancelBtn, "CancelBtn")
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Image = My.Resources.Resources.Cancel24
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'OKBtn
        '
        resources.ApplyResources(Me.OKBtn, "OKBtn")
        Me.OKBtn.Image = My.Resources.Resources.Spunta24
        Me.OKBtn.Name = "OKBtn"
        Me.OKBtn.UseVisualStyleBackColor = True
        '
        'VirtualMidnightInfoLabel
        '
        resources.ApplyResources(Me.VirtualMidnightInfoLabel, "VirtualMidnightInfoLabel")
        Me.VirtualMidnightInfoLabel.BackColor = System.Drawing.SystemColors.Info
        Me.VirtualMidnightInfoLabel.ForeColor = System.Drawing.SystemColors.InfoText
        Me.VirtualMidnightInfoLabel.Name = "VirtualMidnightInfoLabel"
        '
        'AddTimbDialog
        '
        Me.AcceptButton = Me.OKBtn
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBtn
        Me.ControlBox = False
        Me.Controls.Add(Me.VirtualMidnightInfoLabel)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TimbTimeDateTimePicker)
        Me.Controls.Add(Me.TitleLabel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AddTimbDialog"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents TimbTimeDateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents OKBtn As System.Windows.Forms.Button
    Friend WithEvents VirtualMidnightInfoLabel As Label
End Class
