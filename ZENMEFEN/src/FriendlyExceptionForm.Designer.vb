<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FriendlyExceptionForm
    Inherits System.Windows.Forms.Form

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

    Friend WithEvents Message As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Details As System.Windows.Forms.TextBox
    Friend WithEvents btnDetails As System.Windows.Forms.Button
    Friend WithEvents UserDescription As System.Windows.Forms.Label
    Friend WithEvents ExclamationPicture As System.Windows.Forms.PictureBox
    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FriendlyExceptionForm))
        Me.Message = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.Details = New System.Windows.Forms.TextBox
        Me.btnDetails = New System.Windows.Forms.Button
        Me.ExclamationPicture = New System.Windows.Forms.PictureBox
        Me.UserDescription = New System.Windows.Forms.Label
        CType(Me.ExclamationPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Message
        '
        Me.Message.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Message.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Message.Location = New System.Drawing.Point(64, 8)
        Me.Message.Name = "Message"
        Me.Message.Size = New System.Drawing.Size(395, 40)
        Me.Message.TabIndex = 0
        Me.Message.Text = "Eccezione"
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.Location = New System.Drawing.Point(182, 90)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(104, 28)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "&OK"
        '
        'Details
        '
        Me.Details.Anchor = CType(((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.Details.BackColor = System.Drawing.SystemColors.Control
        Me.Details.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Details.Location = New System.Drawing.Point(8, 146)
        Me.Details.Multiline = True
        Me.Details.Name = "Details"
        Me.Details.ReadOnly = True
        Me.Details.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.Details.Size = New System.Drawing.Size(451, 19)
        Me.Details.TabIndex = 2
        Me.Details.WordWrap = False
        '
        'btnDetails
        '
        Me.btnDetails.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDetails.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnDetails.Location = New System.Drawing.Point(355, 97)
        Me.btnDetails.Name = "btnDetails"
        Me.btnDetails.Size = New System.Drawing.Size(104, 20)
        Me.btnDetails.TabIndex = 3
        Me.btnDetails.Text = "&mostra dettagli"
        '
        'ExclamationPicture
        '
        Me.ExclamationPicture.Image = CType(resources.GetObject("ExclamationPicture.Image"), System.Drawing.Image)
        Me.ExclamationPicture.Location = New System.Drawing.Point(8, 8)
        Me.ExclamationPicture.Name = "ExclamationPicture"
        Me.ExclamationPicture.Size = New System.Drawing.Size(51, 135)
        Me.ExclamationPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.ExclamationPicture.TabIndex = 4
        Me.ExclamationPicture.TabStop = False
        '
        'UserDescription
        '
        Me.UserDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UserDescription.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.UserDescription.Location = New System.Drawing.Point(64, 48)
        Me.UserDescription.Name = "UserDescription"
        Me.UserDescription.Size = New System.Drawing.Size(395, 39)
        Me.UserDescription.TabIndex = 5
        '
        'FriendlyExceptionForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(466, 142)
        Me.Controls.Add(Me.UserDescription)
        Me.Controls.Add(Me.ExclamationPicture)
        Me.Controls.Add(Me.btnDetails)
        Me.Controls.Add(Me.Details)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Message)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(1600, 400)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(352, 176)
        Me.Name = "FriendlyExceptionForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FriendlyException"
        Me.TopMost = True
        CType(Me.ExclamationPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
