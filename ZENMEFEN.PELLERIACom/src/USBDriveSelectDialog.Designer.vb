<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class USBDriveSelectDialog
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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(USBDriveSelectDialog))
        Me.USBDrivesListView = New System.Windows.Forms.ListView()
        Me.USBDrivesImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.OKBtn = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'USBDrivesListView
        '
        Me.USBDrivesListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.USBDrivesListView.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.USBDrivesListView.LargeImageList = Me.USBDrivesImageList
        Me.USBDrivesListView.Location = New System.Drawing.Point(0, 26)
        Me.USBDrivesListView.MultiSelect = False
        Me.USBDrivesListView.Name = "USBDrivesListView"
        Me.USBDrivesListView.ShowGroups = False
        Me.USBDrivesListView.Size = New System.Drawing.Size(439, 133)
        Me.USBDrivesListView.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.USBDrivesListView.TabIndex = 0
        Me.USBDrivesListView.UseCompatibleStateImageBehavior = False
        '
        'USBDrivesImageList
        '
        Me.USBDrivesImageList.ImageStream = CType(resources.GetObject("USBDrivesImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.USBDrivesImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.USBDrivesImageList.Images.SetKeyName(0, "PenDrive")
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescriptionLabel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Size = New System.Drawing.Size(439, 26)
        Me.DescriptionLabel.TabIndex = 4
        Me.DescriptionLabel.Text = "Seleziona il disco USB da utilizzare per l'operazione selezionata:"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CancelBtn)
        Me.Panel1.Controls.Add(Me.OKBtn)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 159)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(439, 59)
        Me.Panel1.TabIndex = 5
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelBtn.Image = My.Resources.Resources.Cancel24
        Me.CancelBtn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CancelBtn.Location = New System.Drawing.Point(303, 5)
        Me.CancelBtn.Margin = New System.Windows.Forms.Padding(2)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(125, 43)
        Me.CancelBtn.TabIndex = 1
        Me.CancelBtn.Text = "Annulla"
        Me.CancelBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'OKBtn
        '
        Me.OKBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKBtn.Enabled = False
        Me.OKBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OKBtn.Image = My.Resources.Resources.Spunta24
        Me.OKBtn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.OKBtn.Location = New System.Drawing.Point(174, 5)
        Me.OKBtn.Margin = New System.Windows.Forms.Padding(2)
        Me.OKBtn.Name = "OKBtn"
        Me.OKBtn.Size = New System.Drawing.Size(125, 43)
        Me.OKBtn.TabIndex = 0
        Me.OKBtn.Text = "OK"
        Me.OKBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.OKBtn.UseVisualStyleBackColor = True
        '
        'USBDriveSelectDialog
        '
        Me.AcceptButton = Me.OKBtn
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(439, 218)
        Me.Controls.Add(Me.USBDrivesListView)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.DescriptionLabel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "USBDriveSelectDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Seleziona disco USB"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents USBDrivesListView As ListView
    Friend WithEvents DescriptionLabel As Label
    Friend WithEvents USBDrivesImageList As ImageList
    Friend WithEvents Panel1 As Panel
    Friend WithEvents CancelBtn As Button
    Friend WithEvents OKBtn As Button
End Class
