''' <summary>
''' Groups counts of records, devices, users and download batches, together with the earliest timb
''' time and the database size, into one object. The constructor copies each argument into the field
''' of the same name without computing or checking anything. Every field stays public and writable,
''' so callers can change the values later.
''' </summary>
Public Class DBStatsInfo

    Public TimbsRecordsCount As Integer
    Public FirstTimbDateTime As Date
    Public TimbEditsRecordsCount As Integer

    Public ActiveDevicesCount As Integer
    Public InactiveDevicesCount As Integer

    Public ActiveUsers As Integer
    Public InactiveUsers As Integer

    Public DownloadBatchesCount As Integer
    Public DatabaseSize As Long

    Public Sub New(TimbsRecordsCount As Integer, FirstTimbDateTime As Date, TimbEditsRecordsCount As Integer, ActiveDevicesCount As Integer, InactiveDevicesCount As Integer, ActiveUsers As Integer, InactiveUsers As Integer, DownloadBatchesCount As Integer, DatabaseSize As Long)
        Me.TimbsRecordsCount = TimbsRecordsCount
        Me.FirstTimbDateTime = FirstTimbDateTime
        Me.TimbEditsRecordsCount = TimbEditsRecordsCount
        Me.ActiveDevicesCount = ActiveDevicesCount
        Me.InactiveDevicesCount = InactiveDevicesCount
        Me.ActiveUsers = ActiveUsers
        Me.InactiveUsers = InactiveUsers
        Me.DownloadBatchesCount = DownloadBatchesCount
        Me.DatabaseSize = DatabaseSize
    End Sub

End Class
