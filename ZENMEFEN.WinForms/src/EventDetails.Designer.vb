<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EventDetails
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EventDetails))
        Me.EventIcon = New System.Windows.Forms.Label
        Me.BorderBar = New System.Windows.Forms.Label
        Me.EventText = New System.Windows.Forms.TextBox
        Me.EventSourceTextBox = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'EventIcon
        '
        Me.EventIcon.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.EventIcon.Location = New System.Drawing.Point(12, 9)
        Me.EventIcon.Name = "EventIcon"
        Me.EventIcon.Size = New System.Drawing.Size(48, 48)
        Me.EventIcon.TabIndex = 0
        '
        'BorderBar
        '
        Me.BorderBar.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.BorderBar.Dock = System.Windows.Forms.DockStyle.Left
        Me.BorderBar.Location = New System.Drawing.Point(0, 0)
        Me.BorderBar.Name = "BorderBar"
        Me.BorderBar.Size = New System.Drawing.Size(76, 357)
        Me.BorderBar.TabIndex = 1
        '
        'EventText
        '
        Me.EventText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EventText.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EventText.Location = New System.Drawing.Point(76, 26)
        Me.EventText.MaxLength = 1000000
        Me.EventText.Multiline = True
        Me.EventText.Name = "EventText"
        Me.EventText.ReadOnly = True
        Me.EventText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.EventText.ShortcutsEnabled = False
        Me.EventText.Size = New System.Drawing.Size(400, 331)
        Me.EventText.TabIndex = 2
        '
        'EventSourceTextBox
        '
        Me.EventSourceTextBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.EventSourceTextBox.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EventSourceTextBox.Location = New System.Drawing.Point(76, 0)
        Me.EventSourceTextBox.Name = "EventSourceTextBox"
        Me.EventSourceTextBox.ReadOnly = True
        Me.EventSourceTextBox.Size = New System.Drawing.Size(400, 26)
        Me.EventSourceTextBox.TabIndex = 3
        '
        'EventDetails
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(476, 357)
        Me.Controls.Add(Me.EventText)
        Me.Controls.Add(Me.EventSourceTextBox)
        Me.Controls.Add(Me.EventIcon)
        Me.Controls.Add(Me.BorderBar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "EventDetails"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Dettaglio evento"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents EventIcon As System.Windows.Forms.Label
    Friend WithEvents BorderBar As System.Windows.Forms.Label
    Friend WithEvents EventText As System.Windows.Forms.TextBox
    Friend WithEvents EventSourceTextBox As TextBox
End Class
