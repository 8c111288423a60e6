' Exception for a malformed clock-in file line. It keeps the raw line in Record, while the message
' shows the line after SHA.StringClean.
Imports System

Public Class TimbFileBadFormatException
	Inherits Exception

	Public Sub New(ByVal Record As String)
		MyBase.New("Formato record timbrature non corretto. Record: " & SHA.StringClean(Record, True))

		Me.Record = Record
	End Sub

	Public Sub New(ByVal Record As String, ByVal Message As String)
		MyBase.New(Message & ". Record: " & SHA.StringClean(Record, True))

		Me.Record = Record
	End Sub

	Public Sub New(ByVal Record As String, ByVal Message As String, ByVal InnerException As Exception)
		MyBase.New(Message & ". Record: " & SHA.StringClean(Record, True), InnerException)

		Me.Record = Record
	End Sub

	''' <summary>
	''' The unmodified line, unlike the cleaned copy inside Message.
	''' </summary>
	Public Record As String
End Class
