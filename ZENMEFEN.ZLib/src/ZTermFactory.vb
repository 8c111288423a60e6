''' <summary>
''' Creates the terminal object for a URI as ZTerm.URI writes it: UDP://host[:port],
''' TCP://host[:port] or SER://port[@baud].
''' </summary>
Public Class ZTermFactory
    Public Shared Function Create(ByVal URI As String) As ZTerm
        Dim Pos As Integer = If(URI, "").IndexOf("://")
        If Pos < 0 Then Throw New ArgumentException("URI terminale non valido: " & URI, "URI")
        Dim Address As String = URI.Substring(Pos + 3)
        Select Case URI.Substring(0, Pos).ToUpper
            Case "UDP"
                Return New ZTermUDP(Address)
            Case "TCP"
                Return New ZTermTCP(Address)
            Case "SER"
                Return New ZTermSerial(Address)
            Case Else
                Throw New ArgumentException("Protocollo terminale non supportato: " & URI, "URI")
        End Select
    End Function
End Class
