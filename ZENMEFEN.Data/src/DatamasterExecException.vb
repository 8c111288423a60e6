''' <summary>
''' Eccezione lanciata quando il DBMS non riesce a rispondere ad un comando di query o di azione.
''' </summary>
Public Class DatamasterExecException : Inherits Exception
  Public CommandDetailed As String
  Friend Sub New(ByVal DM As DataMaster, ByVal CMD As IDbCommand, ByVal Message As String, ByVal InnerException As Exception)
    ' The inner error's text is appended in square brackets, so the message alone shows the
    ' cause.
    MyBase.New(Message & " [" & GetExceptionMessage(InnerException) & "]", InnerException)
    CommandDetailed = DataMaster.CommandToString(CMD)
  End Sub
  Overrides Function ToString() As String
    ' {0} is the newline: the base text, a blank line, then "COMMAND:" with the command text
    ' below it.
    Return String.Format("{1}{0}{0}COMMAND:{0}{2}", vbNewLine, ExceptionToString(Me), CommandDetailed)
  End Function
End Class
