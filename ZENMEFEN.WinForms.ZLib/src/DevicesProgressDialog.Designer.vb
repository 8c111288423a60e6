<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DevicesProgressDialog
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
        Me.components = New ComponentModel.Container
        Me.TermsListView = New System.Windows.Forms.ListView
        Me.TermsImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ProgressBar = New System.Windows.Forms.ProgressBar
        Me.StatusLabel = New System.Windows.Forms.Label
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.BottomPanel = New System.Windows.Forms.Panel
        Me.BottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TermsListView
        '
        Me.TermsListView.Dock = System.Windows.Forms.DockStyle.Left
        Me.TermsListView.FullRowSelect = True
        Me.TermsListView.HideSelection = False
        Me.TermsListView.LargeImageList = Me.TermsImageList
        Me.TermsListView.Location = New System.Drawing.Point(0, 0)
        Me.TermsListView.Name = "TermsListView"
        Me.TermsListView.OwnerDraw = True
        Me.TermsListView.Size = New System.Drawing.Size(137, 258)
        Me.TermsListView.SmallImageList = Me.TermsImageList
        Me.TermsListView.TabIndex = 0
        Me.TermsListView.UseCompatibleStateImageBehavior = False
        '
        'TermsImageList
        '
        Me.TermsImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.TermsImageList.ImageSize = New System.Drawing.Size(64, 64)
        Me.TermsImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'ProgressBar
        '
        Me.ProgressBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ProgressBar.Location = New System.Drawing.Point(147, 165)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(432, 23)
        Me.ProgressBar.TabIndex = 1
        '
        'StatusLabel
        '
        Me.StatusLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StatusLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusLabel.Location = New System.Drawing.Point(143, 9)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(436, 153)
        Me.StatusLabel.TabIndex = 3
        Me.StatusLabel.Text = "Avvio operazione in corso..."
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelBtn.Image = My.Resources.Resources.Cancel32
        Me.CancelBtn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CancelBtn.Location = New System.Drawing.Point(320, 3)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(131, 52)
        Me.CancelBtn.TabIndex = 2
        Me.CancelBtn.Text = "Annulla"
        Me.CancelBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.CancelBtn)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(137, 200)
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.Size = New System.Drawing.Size(454, 58)
        Me.BottomPanel.TabIndex = 4
        '
        'DevicesProgressDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(591, 258)
        Me.ControlBox = False
        Me.Controls.Add(Me.BottomPanel)
        Me.Controls.Add(Me.StatusLabel)
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.TermsListView)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DevicesProgressDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Operazione in corso..."
        Me.BottomPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TermsListView As System.Windows.Forms.ListView
    Friend WithEvents TermsImageList As System.Windows.Forms.ImageList
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel

End Class
