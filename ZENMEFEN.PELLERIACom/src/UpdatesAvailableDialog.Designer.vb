<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UpdatesAvailableDialog
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UpdatesAvailableDialog))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.UpdateAvailablePictureBox = New System.Windows.Forms.PictureBox()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DownloadAndInstallButton = New System.Windows.Forms.Button()
        Me.WarnNextTimeButton = New System.Windows.Forms.Button()
        Me.StopWarningButton = New System.Windows.Forms.Button()
        Me.ChangelogPanel = New System.Windows.Forms.Panel()
        Me.ChangelogRichTextBox = New System.Windows.Forms.RichTextBox()
        Me.ChangelogTitleLabel = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1.SuspendLayout()
        CType(Me.UpdateAvailablePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ChangelogPanel.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.UpdateAvailablePictureBox)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(146, 383)
        Me.Panel1.TabIndex = 0
        '
        'UpdateAvailablePictureBox
        '
        Me.UpdateAvailablePictureBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.UpdateAvailablePictureBox.Image = CType(resources.GetObject("UpdateAvailablePictureBox.Image"), System.Drawing.Image)
        Me.UpdateAvailablePictureBox.Location = New System.Drawing.Point(10, 30)
        Me.UpdateAvailablePictureBox.Name = "UpdateAvailablePictureBox"
        Me.UpdateAvailablePictureBox.Size = New System.Drawing.Size(128, 128)
        Me.UpdateAvailablePictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.UpdateAvailablePictureBox.TabIndex = 1
        Me.UpdateAvailablePictureBox.TabStop = False
        '
        'TitleLabel
        '
        Me.TitleLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleLabel.Location = New System.Drawing.Point(146, 0)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(603, 45)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Tag = "E' disponibile un aggiornamento di {0}!"
        Me.TitleLabel.Text = "E' disponibile un aggiornamento del software!"
        Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(146, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(603, 42)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Vuoi scaricare ed installare l'aggiornamento ora?"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DownloadAndInstallButton
        '
        Me.DownloadAndInstallButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DownloadAndInstallButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DownloadAndInstallButton.Image = My.Resources.Resources.ArrowDown16
        Me.DownloadAndInstallButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.DownloadAndInstallButton.Location = New System.Drawing.Point(304, 3)
        Me.DownloadAndInstallButton.Name = "DownloadAndInstallButton"
        Me.DownloadAndInstallButton.Size = New System.Drawing.Size(296, 44)
        Me.DownloadAndInstallButton.TabIndex = 2
        Me.DownloadAndInstallButton.Text = "Scarica ed installa ora"
        Me.DownloadAndInstallButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.DownloadAndInstallButton.UseVisualStyleBackColor = True
        '
        'WarnNextTimeButton
        '
        Me.WarnNextTimeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.WarnNextTimeButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WarnNextTimeButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WarnNextTimeButton.Image = CType(resources.GetObject("WarnNextTimeButton.Image"), System.Drawing.Image)
        Me.WarnNextTimeButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.WarnNextTimeButton.Location = New System.Drawing.Point(3, 3)
        Me.WarnNextTimeButton.Name = "WarnNextTimeButton"
        Me.WarnNextTimeButton.Size = New System.Drawing.Size(295, 44)
        Me.WarnNextTimeButton.TabIndex = 3
        Me.WarnNextTimeButton.Text = "Avvisami la prossima volta"
        Me.WarnNextTimeButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.WarnNextTimeButton.UseVisualStyleBackColor = True
        '
        'StopWarningButton
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.StopWarningButton, 2)
        Me.StopWarningButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StopWarningButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StopWarningButton.Image = My.Resources.Resources.Cancel16
        Me.StopWarningButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.StopWarningButton.Location = New System.Drawing.Point(3, 53)
        Me.StopWarningButton.Name = "StopWarningButton"
        Me.StopWarningButton.Size = New System.Drawing.Size(597, 44)
        Me.StopWarningButton.TabIndex = 4
        Me.StopWarningButton.Text = "Non avvisare più fino al prossimo aggiornamento"
        Me.StopWarningButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.StopWarningButton.UseVisualStyleBackColor = True
        '
        'ChangelogPanel
        '
        Me.ChangelogPanel.Controls.Add(Me.ChangelogRichTextBox)
        Me.ChangelogPanel.Controls.Add(Me.ChangelogTitleLabel)
        Me.ChangelogPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChangelogPanel.Location = New System.Drawing.Point(146, 187)
        Me.ChangelogPanel.Name = "ChangelogPanel"
        Me.ChangelogPanel.Size = New System.Drawing.Size(603, 196)
        Me.ChangelogPanel.TabIndex = 6
        '
        'ChangelogRichTextBox
        '
        Me.ChangelogRichTextBox.AcceptsTab = True
        Me.ChangelogRichTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChangelogRichTextBox.Location = New System.Drawing.Point(0, 27)
        Me.ChangelogRichTextBox.Name = "ChangelogRichTextBox"
        Me.ChangelogRichTextBox.ReadOnly = True
        Me.ChangelogRichTextBox.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.ChangelogRichTextBox.Size = New System.Drawing.Size(603, 169)
        Me.ChangelogRichTextBox.TabIndex = 1
        Me.ChangelogRichTextBox.Text = ""
        Me.ChangelogRichTextBox.Visible = False
        '
        'ChangelogTitleLabel
        '
        Me.ChangelogTitleLabel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.ChangelogTitleLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ChangelogTitleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChangelogTitleLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.ChangelogTitleLabel.Location = New System.Drawing.Point(0, 0)
        Me.ChangelogTitleLabel.Name = "ChangelogTitleLabel"
        Me.ChangelogTitleLabel.Size = New System.Drawing.Size(603, 27)
        Me.ChangelogTitleLabel.TabIndex = 0
        Me.ChangelogTitleLabel.Text = "Novità se aggiorni:"
        Me.ChangelogTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.DownloadAndInstallButton, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.StopWarningButton, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.WarnNextTimeButton, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(146, 87)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(603, 100)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'UpdatesAvailableDialog
        '
        Me.AcceptButton = Me.DownloadAndInstallButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.WarnNextTimeButton
        Me.ClientSize = New System.Drawing.Size(749, 383)
        Me.Controls.Add(Me.ChangelogPanel)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TitleLabel)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UpdatesAvailableDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Aggiornamento disponibile"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.UpdateAvailablePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ChangelogPanel.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As Panel
    Friend WithEvents UpdateAvailablePictureBox As PictureBox
    Friend WithEvents TitleLabel As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents DownloadAndInstallButton As Button
    Friend WithEvents WarnNextTimeButton As Button
    Friend WithEvents StopWarningButton As Button
    Friend WithEvents ChangelogPanel As System.Windows.Forms.Panel
    Friend WithEvents ChangelogRichTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents ChangelogTitleLabel As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
End Class
