' Lets the user pick one ready removable drive and hands it back through SelectedDrive. The
' constructor fixes the drive list, scanning the machine when none is passed. Load shows each
' drive as a list item carrying its DriveInfo in Tag. OK copies the chosen item's drive and closes
' with DialogResult.OK.
Imports System.IO
Imports ZENMEFEN.Base
Public Class USBDriveSelectDialog
    Private USBDrives As DriveList
    Public SelectedDrive As DriveInfo
    Sub New(Optional Drives As DriveList = Nothing)
        MyBase.New()
        InitializeComponent()
        If Drives Is Nothing Then Drives = GetUSBDrives()
        USBDrives = Drives

    End Sub

    Private Function GetUSBDrives() As DriveList
        GetUSBDrives = New DriveList
        For Each di As DriveInfo In My.Computer.FileSystem.Drives
            ' Drives that are not ready are skipped, since reading VolumeLabel on them throws.
            If di.DriveType = DriveType.Removable AndAlso di.IsReady Then
                GetUSBDrives.Add(di)
            End If
        Next
    End Function
    Private Sub USBDriveSelectDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        UI.RegisterControl(Me.OKBtn, My.Resources.Resources.Spunta64)
        UI.RegisterControl(Me.CancelBtn, My.Resources.Resources.Cancel64)
        UI.SetFormInScreen(Me)
        UI.RegisterForm(Me)
        For Each di As DriveInfo In USBDrives
            ' A drive that fails while being read, for example one removed since the list was
            ' built, is left out instead of stopping the load.
            Try
                Dim lvi As New ListViewItem(di.Name + " - " + di.VolumeLabel, "PenDrive")
                lvi.Tag = di
                Me.USBDrivesListView.Items.Add(lvi)
            Catch ex As Exception

            End Try
        Next

    End Sub

    Private Sub USBDrivesListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles USBDrivesListView.SelectedIndexChanged
        OKBtn.Enabled = (USBDrivesListView.SelectedItems.Count = 1)
    End Sub

    Private Sub CancelBtn_Click(sender As Object, e As EventArgs) Handles CancelBtn.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub OKBtn_Click(sender As Object, e As EventArgs) Handles OKBtn.Click
        ' Reads item 0 without checking, relying on OK being enabled only when exactly one item is
        ' selected.
        SelectedDrive = CType(USBDrivesListView.SelectedItems(0).Tag, DriveInfo)
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
