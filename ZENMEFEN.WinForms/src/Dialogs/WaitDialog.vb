Namespace Dialogs
''' <summary>
''' Modeless "please wait" dialog with a status line, a progress bar and a cancel button, written
''' from what the program uses. The caller pumps messages (Application.DoEvents) and reads
''' Cancelled; each change repaints at once.
''' </summary>
Public Class WaitDialog
    Inherits Form

    Private ReadOnly StatusLabel As New Label With {.Location = New Point(12, 12), .Size = New Size(376, 34), .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right}
    Private ReadOnly ProgressBar As New Windows.Forms.ProgressBar With {.Location = New Point(12, 50), .Size = New Size(376, 22), .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right}
    Private WithEvents CancelBtn As New Button With {.Text = "Annulla", .Location = New Point(298, 82), .Size = New Size(90, 27), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
    Private pCancelled As Boolean = False

    Public Sub New()
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        Me.ControlBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(400, 120)
        Me.Controls.AddRange(New Control() {StatusLabel, ProgressBar, CancelBtn})
    End Sub

    Public Sub New(ByVal Owner As Form)
        Me.New()
        Me.Owner = Owner
    End Sub

    Public Property Title As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = value
            Me.Refresh()
        End Set
    End Property

    Public Property Status As String
        Get
            Return StatusLabel.Text
        End Get
        Set(ByVal value As String)
            StatusLabel.Text = value
            StatusLabel.Refresh()
        End Set
    End Property

    Public Property ProgressMin As Integer
        Get
            Return ProgressBar.Minimum
        End Get
        Set(ByVal value As Integer)
            ProgressBar.Minimum = value
            ProgressBar.Refresh()
        End Set
    End Property

    Public Property ProgressMax As Integer
        Get
            Return ProgressBar.Maximum
        End Get
        Set(ByVal value As Integer)
            ' Value is lowered first so it never exceeds the new maximum.
            If ProgressBar.Value > value Then ProgressBar.Value = Math.Max(value, ProgressBar.Minimum)
            ProgressBar.Maximum = value
            ProgressBar.Refresh()
        End Set
    End Property

    ''' <summary>Clamped to ProgressMin..ProgressMax.</summary>
    Public Property Progress As Integer
        Get
            Return ProgressBar.Value
        End Get
        Set(ByVal value As Integer)
            ProgressBar.Value = Math.Max(ProgressBar.Minimum, Math.Min(ProgressBar.Maximum, value))
            ProgressBar.Refresh()
        End Set
    End Property

    Public Sub ProgressIncrease()
        Progress += 1
    End Sub

    Public Sub ProgressEnd()
        Progress = ProgressMax
    End Sub

    Public ReadOnly Property Cancelled As Boolean
        Get
            Return pCancelled
        End Get
    End Property

    Private Sub CancelBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelBtn.Click
        pCancelled = True
        CancelBtn.Enabled = False
        CancelBtn.Text = "attendere..."
    End Sub
End Class
End Namespace
