<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReadRFIDFromDeviceDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReadRFIDFromDeviceDialog))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TermListView = New System.Windows.Forms.ListView()
        Me.TermImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.InfoLabel = New System.Windows.Forms.Label()
        Me.WaitLabel = New System.Windows.Forms.Label()
        Me.OtherDeviceButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(367, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Seleziona il terminale su cui leggere il codice RFID:"
        '
        'TermListView
        '
        Me.TermListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TermListView.HideSelection = False
        Me.TermListView.LargeImageList = Me.TermImageList
        Me.TermListView.Location = New System.Drawing.Point(12, 32)
        Me.TermListView.Name = "TermListView"
        Me.TermListView.Size = New System.Drawing.Size(595, 196)
        Me.TermListView.TabIndex = 1
        Me.TermListView.UseCompatibleStateImageBehavior = False
        '
        'TermImageList
        '
        Me.TermImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.TermImageList.ImageSize = New System.Drawing.Size(48, 48)
        Me.TermImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'InfoLabel
        '
        Me.InfoLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.InfoLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InfoLabel.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.InfoLabel.Location = New System.Drawing.Point(0, 268)
        Me.InfoLabel.Name = "InfoLabel"
        Me.InfoLabel.Padding = New System.Windows.Forms.Padding(5)
        Me.InfoLabel.Size = New System.Drawing.Size(619, 108)
        Me.InfoLabel.TabIndex = 2
        Me.InfoLabel.Text = "SELEZIONARE UN TERMINALE"
        Me.InfoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'WaitLabel
        '
        Me.WaitLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.WaitLabel.BackColor = System.Drawing.SystemColors.Info
        Me.WaitLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.WaitLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WaitLabel.ForeColor = System.Drawing.SystemColors.InfoText
        Me.WaitLabel.Image = Global.ZENMEFEN.PELLERIACom.My.Resources.Resources.LoadingAnimation
        Me.WaitLabel.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.WaitLabel.Location = New System.Drawing.Point(147, 86)
        Me.WaitLabel.Name = "WaitLabel"
        Me.WaitLabel.Padding = New System.Windows.Forms.Padding(15)
        Me.WaitLabel.Size = New System.Drawing.Size(324, 89)
        Me.WaitLabel.TabIndex = 3
        Me.WaitLabel.Text = "ATTENDERE..."
        Me.WaitLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.WaitLabel.Visible = False
        '
        'OtherDeviceButton
        '
        Me.OtherDeviceButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OtherDeviceButton.Image = Global.ZENMEFEN.PELLERIACom.My.Resources.Resources.OpenFolder16
        Me.OtherDeviceButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.OtherDeviceButton.Location = New System.Drawing.Point(402, 234)
        Me.OtherDeviceButton.Name = "OtherDeviceButton"
        Me.OtherDeviceButton.Size = New System.Drawing.Size(205, 31)
        Me.OtherDeviceButton.TabIndex = 4
        Me.OtherDeviceButton.Text = "Altro terminale..."
        Me.OtherDeviceButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.OtherDeviceButton.UseVisualStyleBackColor = True
        '
        'ReadRFIDFromDeviceDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(619, 376)
        Me.Controls.Add(Me.OtherDeviceButton)
        Me.Controls.Add(Me.WaitLabel)
        Me.Controls.Add(Me.InfoLabel)
        Me.Controls.Add(Me.TermListView)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ReadRFIDFromDeviceDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Leggi codice RFID da un terminale di rete"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TermListView As System.Windows.Forms.ListView
    Friend WithEvents TermImageList As System.Windows.Forms.ImageList
    Friend WithEvents InfoLabel As System.Windows.Forms.Label
    Friend WithEvents WaitLabel As System.Windows.Forms.Label
    Friend WithEvents OtherDeviceButton As System.Windows.Forms.Button
End Class
