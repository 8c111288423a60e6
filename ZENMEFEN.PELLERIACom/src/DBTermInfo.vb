' Describes one terminal as read from a database row: its code, whether it is active, its push
' settings, device identity, MAC address and export formats. Export counts as active only when a
' filename format is set. ExportFilename then fills that format with the parts of the current time
' through ParamField.
Imports System.Net.NetworkInformation
Imports ZENMEFEN.Data

Public Class DBTermInfo
  Public ID As Integer = 0
  Public Code As String = ""
  Public Active As Boolean = True
  Public IsPush As Boolean = False

  Public ExportFilenameFormat As String = Nothing
  ''' <summary>
  ''' Record layout with alignment and format specifiers inside each placeholder; the row
  ''' constructor overwrites it.
  ''' </summary>
  Public ExportRecordFormat As String = "{TermCode,-10};{UserCode,-20};{DateTime:dd/MM/yyyy HH:mm:ss};{WeekDay};{Function};{Source};{WorkCode:0000000000}"

  Friend SerialNumberRequested As Boolean = False

  Public Platform As String
  Public Model As String
  Public SerialNumber As String
  Public Name As String
  Public PushCommands As String
  Public MACAddress As PhysicalAddress
  Public DiscardTimbs As Boolean

  Public Sub New()

  End Sub

  Public Sub New(ByVal DR As DataRow)
    ID = DR("ID")
    Active = DR.GetValue(Of Boolean)("Active", False)
    ExportFilenameFormat = DR.GetValue(Of String)("ExportFilename", Nothing)
    ExportRecordFormat = DR.GetValue(Of String)("ExportRecordFormat", Nothing)
    Code = DR.GetValue(Of String)("Code", Nothing)
    IsPush = DR.GetValue(Of Boolean)("IsPush", False)
    Platform = DR.GetValue(Of String)("Platform", Nothing)
    Model = DR.GetValue(Of String)("Model", Nothing)
    SerialNumber = DR.GetValue(Of String)("SerialNumber", Nothing)
    Name = DR.GetValue(Of String)("Name", Nothing)
    PushCommands = DR.GetValue(Of String)("PushCommands", "")
    Dim S As String = DR.GetValue(Of String)("MACAddress", Nothing)
    ' There are three cases: a null column gives Nothing, an empty string gives
    ' PhysicalAddress.None, and anything else is parsed. PhysicalAddress.Parse throws
    ' FormatException on malformed text.
    If S Is Nothing Then MACAddress = Nothing Else If S.Length > 0 Then MACAddress = PhysicalAddress.Parse(S) Else MACAddress = PhysicalAddress.None
    DiscardTimbs = DR.GetValue(Of Boolean)("DiscardTimbs", False)
  End Sub

  Public ReadOnly Property ExportFilename() As String
    Get
      ' With no filename format there is nothing to export, so the result is Nothing.
      If Not ExportActive Then Return Nothing
      Dim P As New ParamField(ExportFilenameFormat)
      ' Now is read once so all the parts agree. Reading it for each part could mix two instants
      ' around a boundary such as 23:59:59 and 00:00:00.
      Dim T As DateTime = Now
      With P.ParamValues
        .Add("now", T)
        .Add("year", T.Year)
        .Add("month", T.Month)
        .Add("day", T.Day)
        .Add("hour", T.Hour)
        .Add("minute", T.Minute)
        .Add("second", T.Second)
      End With
      Return P.ToString
    End Get
  End Property

  Public ReadOnly Property ExportActive() As Boolean
    Get
      Return ExportFilenameFormat IsNot Nothing
    End Get
  End Property
End Class
