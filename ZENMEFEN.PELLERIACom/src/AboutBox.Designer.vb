<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AboutBox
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AboutBox))
        Me.SoftwareNameLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.SoftwareTitleLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.QRCodePictureBox = New System.Windows.Forms.PictureBox()
        Me.CompanyNameLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.CompanyCityLabel = New System.Windows.Forms.Label()
        Me.VersionLabel = New System.Windows.Forms.Label()
        Me.LoadingAnimTimer = New System.Windows.Forms.Timer(Me.components)
        Me.BottomCompanyFlowLayoutPanel = New System.Windows.Forms.FlowLayoutPanel()
        CType(Me.QRCodePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BottomCompanyFlowLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'SoftwareNameLinkLabel
        '
        resources.ApplyResources(Me.SoftwareNameLinkLabel, "SoftwareNameLinkLabel")
        Me.SoftwareNameLinkLabel.BackColor = System.Drawing.Color.Transparent
        Me.SoftwareNameLinkLabel.ForeColor = System.Drawing.Color.White
        Me.SoftwareNameLinkLabel.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.SoftwareNameLinkLabel.LinkColor = System.Drawing.Color.White
        Me.SoftwareNameLinkLabel.Name = "SoftwareNameLinkLabel"
        Me.SoftwareNameLinkLabel.TabStop = True
        Me.SoftwareNameLinkLabel.VisitedLinkColor = System.Drawing.Color.White
        '
        'SoftwareTitleLinkLabel
        '
        resources.ApplyResources(Me.SoftwareTitleLinkLabel, "SoftwareTitleLinkLabel")
        Me.SoftwareTitleLinkLabel.BackColor = System.Drawing.Color.Transparent
        Me.SoftwareTitleLinkLabel.ForeColor = System.Drawing.Color.White
        Me.SoftwareTitleLinkLabel.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.SoftwareTitleLinkLabel.LinkColor = System.Drawing.Color.White
        Me.SoftwareTitleLinkLabel.Name = "SoftwareTitleLinkLabel"
        Me.SoftwareTitleLinkLabel.TabStop = True
        Me.SoftwareTitleLinkLabel.VisitedLinkColor = System.Drawing.Color.White
        '
        'QRCodePictureBox
        '
        Me.QRCodePictureBox.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.QRCodePictureBox, "QRCodePictureBox")
        Me.QRCodePictureBox.Name = "QRCodePictureBox"
        Me.QRCodePictureBox.TabStop = False
        '
        'CompanyNameLinkLabel
        '
        resources.ApplyResources(Me.CompanyNameLinkLabel, "CompanyNameLinkLabel")
        Me.CompanyNameLinkLabel.BackColor = System.Drawing.Color.Transparent
        Me.CompanyNameLinkLabel.ForeColor = System.Drawing.Color.Black
        Me.CompanyNameLinkLabel.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.CompanyNameLinkLabel.LinkColor = System.Drawing.Color.Black
        Me.CompanyNameLinkLabel.Name = "CompanyNameLinkLabel"
        Me.CompanyNameLinkLabel.TabStop = True
        Me.CompanyNameLinkLabel.VisitedLinkColor = System.Drawing.Color.Black
        '
        'CompanyCityLabel
        '
        resources.ApplyResources(Me.CompanyCityLabel, "CompanyCityLabel")
        Me.CompanyCityLabel.BackColor = System.Drawing.Color.Transparent
        Me.CompanyCityLabel.ForeColor = System.Drawing.Color.Black
        Me.CompanyCityLabel.Name = "CompanyCityLabel"
        Me.CompanyCityLabel.TabStop = True
        '
        'VersionLabel
        '
        resources.ApplyResources(Me.VersionLabel, "VersionLabel")
        Me.VersionLabel.BackColor = System.Drawing.Color.Transparent
        Me.VersionLabel.ForeColor = System.Drawing.Color.Black
        Me.VersionLabel.Name = "VersionLabel"
        Me.VersionLabel.TabStop = True
        '
        'LoadingAnimTimer
        '
        '
        'BottomCompanyFlowLayoutPanel
        '
        Me.BottomCompanyFlowLayoutPanel.BackColor = System.Drawing.Color.Transparent
        Me.BottomCompanyFlowLayoutPanel.Controls.Add(Me.CompanyNameLinkLabel)
        Me.BottomCompanyFlowLayoutPanel.Controls.Add(Me.CompanyCityLabel)
        resources.ApplyResources(Me.BottomCompanyFlowLayoutPanel, "BottomCompanyFlowLayoutPanel")
        Me.BottomCompanyFlowLayoutPanel.Name = "BottomCompanyFlowLayoutPanel"
        '
        'AboutBox
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.AboutBoxBackground
        Me.Controls.Add(Me.QRCodePictureBox)
        Me.Controls.Add(Me.SoftwareTitleLinkLabel)
        Me.Controls.Add(Me.BottomCompanyFlowLayoutPanel)
        Me.Controls.Add(Me.VersionLabel)
        Me.Controls.Add(Me.SoftwareNameLinkLabel)
        Me.DoubleBuffered = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutBox"
        Me.ShowInTaskbar = False
        CType(Me.QRCodePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BottomCompanyFlowLayoutPanel.ResumeLayout(False)
        Me.BottomCompanyFlowLayoutPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SoftwareNameLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents SoftwareTitleLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents QRCodePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents CompanyNameLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents CompanyCityLabel As System.Windows.Forms.Label
    Friend WithEvents VersionLabel As System.Windows.Forms.Label
    Friend WithEvents LoadingAnimTimer As System.Windows.Forms.Timer
    Friend WithEvents BottomCompanyFlowLayoutPanel As System.Windows.Forms.FlowLayoutPanel

End Class
