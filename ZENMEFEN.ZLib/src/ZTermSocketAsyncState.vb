' Holds per-connection state for asynchronous socket reads: the socket, its peer, a 262,144-byte
' receive buffer allocated up front, and a fill offset.
Imports System.Net.Sockets

Class ZTermSocketAsyncState

    Public Socket As Socket
    Public RXBuffer() As Byte
    Public RXOffset As Integer

    Public RemoteEndPoint As Net.IPEndPoint
    Public Const RXBufferLen As Integer = 4096 * 64 '256 * 1024

    Public Sub New(ByVal Socket As Socket, ByVal RemoteEndPoint As Net.IPEndPoint)
        Me.Socket = Socket
        Me.RemoteEndPoint = RemoteEndPoint
        ReDim Me.RXBuffer(RXBufferLen - 1)
    End Sub

End Class
