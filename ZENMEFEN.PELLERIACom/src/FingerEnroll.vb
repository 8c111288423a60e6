Imports FingerprintReader

''' <summary>
''' Enrols fingerprints from the USB reader into the user's Fingerprints (at most 10, each in the next
''' free finger slot). The user is changed in memory only: the caller saves it.
''' </summary>
Public Class FingerEnroll

    Private ReadOnly User As DBUserInfo
    Private Reader As UsbReader

    Public Sub New(ByVal User As DBUserInfo)
        InitializeComponent()
        Me.User = User
    End Sub

    Private Sub FingerEnroll_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        UserLabel.Text = User.ToString()
        Try
            Reader = New UsbReader()
        Catch ex As Exception
            ' The reader's driver is missing: the dialog shows how to install it.
            Using FID As New FingerInstallDialog(ex)
                FID.ShowDialog(Me)
            End Using
        End Try
        RefreshCount()
    End Sub

    Private Sub AcquireButton_Click(sender As Object, e As EventArgs) Handles AcquireButton.Click
        Try
            User.Fingerprints.Add(User, Reader.Capture(User.Fingerprints.NewFingerIndex))
        Catch ex As Exception
            ElabEx(ex, "Errore acquisizione impronta da lettore USB")
        End Try
        RefreshCount()
    End Sub

    Private Sub RefreshCount()
        CountLabel.Text = String.Format("Impronte memorizzate: {0} di 10", User.Fingerprints.Count)
        AcquireButton.Enabled = Reader IsNot Nothing AndAlso User.Fingerprints.NewFingerIndex >= 0
    End Sub

    Private Sub FingerEnroll_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        If Reader IsNot Nothing Then Reader.Dispose()
    End Sub

End Class
