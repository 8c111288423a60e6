<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TimeProgressBar
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.TimeLabel = New System.Windows.Forms.Label()
        Me.TimeTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'ProgressBar
        '
        Me.ProgressBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.ProgressBar.Location = New System.Drawing.Point(0, 0)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(423, 23)
        Me.ProgressBar.TabIndex = 0
        '
        'TimeLabel
        '
        Me.TimeLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TimeLabel.ForeColor = System.Drawing.SystemColors.Highlight
        Me.TimeLabel.Location = New System.Drawing.Point(0, 26)
        Me.TimeLabel.Name = "TimeLabel"
        Me.TimeLabel.Size = New System.Drawing.Size(423, 18)
        Me.TimeLabel.TabIndex = 1
        Me.TimeLabel.Tag = "Tempo rimanente: {0}"
        Me.TimeLabel.Text = "Tempo rimanente: (calcolo in corso...)"
        Me.TimeLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.TimeLabel.Visible = False
        '
        'TimeTimer
        '
        Me.TimeTimer.Interval = 1000
        '
        'TimeProgressBar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TimeLabel)
        Me.Controls.Add(Me.ProgressBar)
        Me.MaximumSize = New System.Drawing.Size(5000, 48)
        Me.MinimumSize = New System.Drawing.Size(160, 48)
        Me.Name = "TimeProgressBar"
        Me.Size = New System.Drawing.Size(423, 48)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents TimeLabel As System.Windows.Forms.Label
    Friend WithEvents TimeTimer As System.Windows.Forms.Timer

End Class
