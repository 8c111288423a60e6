' Builds connection-failure exceptions whose message joins the terminal's StandardName with an
' Italian description of the ConnectResult; the shared description lookup can also be called on
' its own.
Imports ZENMEFEN.ZLib

Public Class ZTermConnectException
    Inherits Exception

    ''' <summary>Restituisce una stringa che descrive il risultato di connessione</summary>
    Public Shared Function GetConnectResDescription(ByVal ConnectResult As ConnectResult) As String
        ' UserAlreadyExist and UserNotExist both map to the same wrong-PIN text; any value not
        ' listed here, OK included, falls back to the enum member's name.
        Select Case ConnectResult
            Case ConnectResult.EvaluationError
                Return "errore di valutazione... Il terminale è connesso!"
            Case ConnectResult.SocketError
                Return "errore di connessione"
            Case ConnectResult.Timeout
                Return "terminale non raggiungibile"
            Case ConnectResult.UserAlreadyExist, ConnectResult.UserNotExist
                Return "Pin non corretto"
            Case ConnectResult.UnknownError
                Return "errore sconosciuto"
            Case Else
                Return ConnectResult.ToString
        End Select
    End Function

    Public Sub New(ByVal Term As ZLib.ZTerm, ByVal ConnectResult As ConnectResult)
        ' The description is computed inside the base constructor call, before any instance
        ' exists, so GetConnectResDescription has to be Shared.
        MyBase.New(String.Format("Errore connessione a {0}: {1}", Term.StandardName, GetConnectResDescription(ConnectResult)))
    End Sub

End Class
