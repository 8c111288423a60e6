<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FingerEnroll
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.UserLabel = New System.Windows.Forms.Label()
        Me.CountLabel = New System.Windows.Forms.Label()
        Me.AcquireButton = New System.Windows.Forms.Button()
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'UserLabel
        '
        Me.UserLabel.AutoSize = True
        Me.UserLabel.Location = New System.Drawing.Point(12, 15)
        Me.UserLabel.Name = "UserLabel"
        '
        'CountLabel
        '
        Me.CountLabel.AutoSize = True
        Me.CountLabel.Location = New System.Drawing.Point(12, 45)
        Me.CountLabel.Name = "CountLabel"
        '
        'AcquireButton
        '
        Me.AcquireButton.Location = New System.Drawing.Point(12, 80)
        Me.AcquireButton.Name = "AcquireButton"
        Me.AcquireButton.Size = New System.Drawing.Size(150, 30)
        Me.AcquireButton.TabIndex = 0
        Me.AcquireButton.Text = "Acquisisci impronta"
        '
        'CloseBtn
        '
        Me.CloseBtn.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CloseBtn.Location = New System.Drawing.Point(222, 80)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(100, 30)
        Me.CloseBtn.TabIndex = 1
        Me.CloseBtn.Text = "Chiudi"
        '
        'FingerEnroll
        '
        Me.AcceptButton = Me.CloseBtn
        Me.CancelButton = Me.CloseBtn
        Me.ClientSize = New System.Drawing.Size(334, 122)
        Me.Controls.Add(Me.UserLabel)
        Me.Controls.Add(Me.CountLabel)
        Me.Controls.Add(Me.AcquireButton)
        Me.Controls.Add(Me.CloseBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FingerEnroll"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Acquisizione impronte da lettore USB"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents UserLabel As System.Windows.Forms.Label
    Friend WithEvents CountLabel As System.Windows.Forms.Label
    Friend WithEvents AcquireButton As System.Windows.Forms.Button
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
End Class
