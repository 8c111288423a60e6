' Collects the outcome of one download batch: each downloaded device adds its display name to a
' comma-separated OK list, bumps the OK count and adds its record count to TimbCount, while each
' failure is added the same way to the KO list. Reset returns everything to zero so the object can
' be reused for the next batch.
Imports ZENMEFEN.ZLib
Public Class DownloadBatchInfo
    Public ID As Integer = 0
    Public OKDevices As New Text.StringBuilder
    Public OKDeviceCount As Integer = 0
    Public KODevices As New Text.StringBuilder
    Public KODeviceCount As Integer = 0
    Public TimbCount As Integer = 0
    Public Sub Reset()
        ID = 0
        OKDevices.Clear()
        OKDeviceCount = 0
        KODevices.Clear()
        KODeviceCount = 0
        TimbCount = 0
    End Sub

    Public Sub OnDeviceDownloaded(TimbCount As Integer, Term As ZTerm)
        OKDeviceCount += 1
        If OKDevices.Length > 0 Then OKDevices.Append(", ")
        ' The terminal's Name is shown only when NameRequested is set and Name is not empty,
        ' otherwise StandardName, so a requested but blank name still lists the device.
        OKDevices.Append(If(Term.NameRequested AndAlso Term.Name.Length > 0, Term.Name, Term.StandardName))
        ' Me is required because the parameter shadows the field.
        Me.TimbCount += TimbCount
    End Sub
    Public Sub OnDeviceFailed(Term As ZTerm)
        KODeviceCount += 1
        If KODevices.Length > 0 Then KODevices.Append(", ")
        KODevices.Append(If(Term.NameRequested AndAlso Term.Name.Length > 0, Term.Name, Term.StandardName))
    End Sub
    Public Sub OnDeviceFailed(Text As String)
        KODeviceCount += 1
        If KODevices.Length > 0 Then KODevices.Append(", ")
        KODevices.Append(Text)
    End Sub
End Class
