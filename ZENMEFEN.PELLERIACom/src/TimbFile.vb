' Parses one tab-separated line of a clock-in export file into typed fields, rejecting malformed
' lines with TimbFileBadFormatException. It also maps the reading medium to the library attendance
' type. TimbFileRecordList is a plain list of such records.
Imports System.Globalization

Public Class TimbFileRecordList
	Inherits List(Of TimbFileRecordInfo)

End Class

' <UserCode>    <Date>  <DeviceID>     <StatusCode>    <Media>     <WorkCode>
' 001           2009-12-31 23:59:59    01              2           12
Public Class TimbFileRecordInfo
	Public Sub New()

	End Sub

	Public Sub New(ByVal Record As String)
		' A fixed en-US culture keeps date parsing independent of the machine's regional settings.
		Static EngCulture As New System.Globalization.CultureInfo("en-US")

		Dim RecordFields() As String = Record.Split(vbTab)

		' Exactly six tab-separated fields are required, so a missing column or an extra trailing
		' tab fails here.
		If RecordFields.Length <> 6 Then Throw New TimbFileBadFormatException(Record, "Campi attesi: 6, campi rilevati: " & RecordFields.Length)

		UserCode = RecordFields(0).Trim
		If UserCode.Length = 0 Then Throw New TimbFileBadFormatException(Record, "Campo codice utente non compilato")
		' After trimming, the user code must be 1 to 9 characters long.
		If UserCode.Length > 9 Then Throw New TimbFileBadFormatException(Record, "Campo codice utente troppo lungo")

		' Seconds are required: "2009-12-31 23:59:59" parses, while "2009-12-31 23:59" is
		' rejected.
		If Not Date.TryParseExact(RecordFields(1), "yyyy-MM-dd HH:mm:ss", EngCulture, DateTimeStyles.AssumeLocal, Me.DateTime) Then Throw New TimbFileBadFormatException(Record, "Data/ora in formato non corretto ""yyyy-MM-dd HH:mm:ss""")

		' The device ID is kept as trimmed text without checks and may be empty.
		DeviceID = RecordFields(2).Trim

		' Status must fit in a byte, 0 to 255, so "256" or "-1" is rejected.
		If Not Byte.TryParse(RecordFields(3).Trim, Status) Then Throw New TimbFileBadFormatException(Record, "Status non numerico o non corretto")

		Dim IType As Integer
		If Not Integer.TryParse(RecordFields(4).Trim, IType) Then Throw New TimbFileBadFormatException(Record, "Media di lettura non numerico o non corretto")
		Type = IType
		' A number that is not one of the three known media is not an error; it becomes Unknown.
		If Type <> TimbFileRecordMediaEnum.Fingerprint AndAlso Type <> TimbFileRecordMediaEnum.Keyboard AndAlso Type <> TimbFileRecordMediaEnum.RFID Then Type = TimbFileRecordMediaEnum.Unknown

		' The work code must be an unsigned integer, so a negative value is rejected.
		If Not UInteger.TryParse(RecordFields(5).Trim, WorkCode) Then Throw New TimbFileBadFormatException(Record, "Workcode non numerico o non corretto")
	End Sub

	Public ReadOnly Property AttendanceType() As ZLib.AttendanceType
		Get
			Select Case Me.Type
				Case TimbFileRecordMediaEnum.Fingerprint
					Return ZLib.AttendanceType.Fingerprint
				Case TimbFileRecordMediaEnum.Keyboard
					Return ZLib.AttendanceType.Keyboard
				Case TimbFileRecordMediaEnum.RFID
					Return ZLib.AttendanceType.RFID
				Case Else
					Return ZLib.AttendanceType.Unknown
			End Select
		End Get
	End Property

	Public UserCode As String
	Public DateTime As Date
	Public DeviceID As String
	Public Status As Byte
	Public Type As TimbFileRecordMediaEnum
	Public WorkCode As UInteger
End Class
