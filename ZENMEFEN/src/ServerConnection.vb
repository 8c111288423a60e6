' Wraps one accepted socket and keeps an asynchronous read loop running that appends arriving
' bytes to a 4096-byte receive buffer; data can be sent either asynchronously or synchronously.
' The constructor stores the socket and the three delegates, then arms the first read. Each
' completed read appends its bytes under RXBufferLock, raises DataReceived and calls the received
' delegate, and only then arms the next read. Consumers drain the buffer through ReceivedBytes,
' ReceivedString or ReceivedBufferClear, which also restarts reading if a full buffer had paused
' it. A zero-byte read raises Disconnect, calls the disconnect delegate and disposes the
' connection.
Imports System.Net.Sockets
Imports System.Net
Imports System.Text
Public Class ServerConnection
    Implements IDisposable

    'Usando delegates, come da msdn
    Public Event Disconnect(ByVal sender As Object, ByVal e As EventArgs)
    Public Event DataReceived(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Carries the exception from a failed socket operation to ExceptionThrown handlers;
    ''' CancelError starts False.
    ''' </summary>
    Public Class ExceptionEventArgs
        Inherits EventArgs
        Public Exception As Exception
        Public CancelError As Boolean = False
        Public Sub New(ByVal ThrowedException As Exception)
            Exception = ThrowedException
        End Sub
    End Class

    Public Event ExceptionThrown(ByVal sender As Object, ByVal e As ExceptionEventArgs)
    Private IsDisposed As Boolean = False

    Protected Sock As Socket
    ''' <summary>
    ''' Fixed receive area with indices 0 to 4095; RXBufLength counts the valid bytes held at its
    ''' start.
    ''' </summary>
    Protected RXBuffer(4095) As Byte
    Protected RXBufLength As Short = 0      'Indice dell'RXBuffer
    ''' <summary>
    ''' The read callback and the draining members lock on this string instance so their updates to
    ''' the buffer, its length and the read-state fields below do not interleave.
    ''' </summary>
    Protected RXBufferLock As String = "Lock"
    ''' <summary>
    ''' Offset where the pending BeginReceive writes; when the read completes it is compared with
    ''' RXBufLength to detect a drain that happened in between.
    ''' </summary>
    Private RXArmedOffset As Integer = 0
    ''' <summary>
    ''' True while no read is outstanding because the buffer was full; ReceivedBufferClear uses it
    ''' to decide whether to re-arm.
    ''' </summary>
    Private RXReadPaused As Boolean = False
    Protected prvRemoteEndPoint As System.Net.IPEndPoint
    Public ReadOnly Properties As New Hashtable()
    Private OnDisconnectAction As OnDisconnect
    Private OnDataSentAction As OnDataSent
    Private OnDataReceivedAction As OnDataReceived

    Public ReadOnly Property GetSocket() As Socket
        Get
            Return Sock
        End Get
    End Property

    Public ReadOnly Property GetRemoteEndPoint() As System.Net.IPEndPoint
        Get
            Return prvRemoteEndPoint
        End Get
    End Property

    Protected Sub OnReceive()

    End Sub

    Protected Sub OnSend(ByRef SendBuf() As Byte, ByVal SynchroSend As Boolean)

    End Sub

    ''' <summary>
    ''' Requires a non-null socket. The remote endpoint is captured here so it stays readable after
    ''' the socket is closed. The first read is armed before the constructor returns, so the
    ''' delegates may be called on a pool thread as soon as data arrives.
    ''' </summary>
    Friend Sub New(ByRef ClientSocket As Socket, ByRef DisconnectDelegate As OnDisconnect, ByRef DataSentDelegate As OnDataSent, ByRef DataReceivedDelegate As OnDataReceived)
        If ClientSocket Is Nothing Then Throw New Exception("Creata una ServerConnection con Socket vuoto")
        Sock = ClientSocket
        prvRemoteEndPoint = Sock.RemoteEndPoint
        OnDisconnectAction = DisconnectDelegate
        OnDataSentAction = DataSentDelegate
        OnDataReceivedAction = DataReceivedDelegate
        InitReadRecursion()
    End Sub

    ''' <summary>
    ''' Hashtable.Synchronized returns a thread-safe wrapper, so the receive thread and callers can
    ''' share this table.
    ''' </summary>
    Public ReadOnly Contents As Hashtable = Hashtable.Synchronized(New Hashtable())


    ''' <summary>
    ''' Arms one BeginReceive into the free tail of the buffer. Example: with 1000 bytes held, it
    ''' asks for at most 3096 bytes written from index 1000; with 4096 held, it starts nothing and
    ''' marks reading as paused.
    ''' </summary>
    Protected Sub InitReadRecursion()
        Try

            ' Any exception here is reported through ExceptionThrown; no further read is started
            ' and no Disconnect event is raised.
            Dim Offset As Integer
            SyncLock (RXBufferLock)
                Offset = RXBufLength
                ' A full buffer pauses reading until a consumer drains it.
                RXReadPaused = (Offset >= 4096)
                RXArmedOffset = Offset
            End SyncLock
            If Offset >= 4096 Then Return
            Sock.BeginReceive(RXBuffer, Offset, 4096 - Offset, SocketFlags.None, New AsyncCallback(AddressOf OnReadRecursive), Sock)

        Catch Ex As Exception
            RaiseEvent ExceptionThrown(Me, New ExceptionEventArgs(Ex))
        End Try
    End Sub

    ''' <summary>
    ''' Completion callback for the read armed by InitReadRecursion, running on a thread-pool
    ''' thread; EndReceive, the offset fix-up and the length update all happen inside the lock, as
    ''' one step relative to consumers.
    ''' </summary>
    Protected Sub OnReadRecursive(ByVal ar As IAsyncResult)
        Dim BufLen As Integer

        Try

            SyncLock (RXBufferLock)
                BufLen = CType(ar.AsyncState, Socket).EndReceive(ar)
                If BufLen > 0 Then
                    ' Bytes land at the armed offset; move them down if the buffer was drained meanwhile.
                    If RXArmedOffset <> RXBufLength Then Array.Copy(RXBuffer, RXArmedOffset, RXBuffer, RXBufLength, BufLen)
                    RXBufLength += BufLen
                End If
            End SyncLock
            If BufLen > 0 Then
                ' Handlers run after the lock is released, and the next read is armed only after
                ' they return.
                OnReceive()

                RaiseEvent DataReceived(Me, New EventArgs())
                OnDataReceivedAction(Me)
            Else
                RaiseEvent Disconnect(Me, New EventArgs())
                OnDisconnectAction(Me)
            End If

        Catch SEx As SocketException
            ' A socket error from EndReceive leaves BufLen at 0, so the peer is treated as gone;
            ' an error thrown later by a handler leaves BufLen positive and is ignored here.
            If BufLen = 0 Then
                RaiseEvent Disconnect(Me, New EventArgs())
                OnDisconnectAction(Me)
            End If
        Catch OdEx As ObjectDisposedException
        Catch Ex As Exception
            ' The exception is reported only: this callback runs on a thread-pool thread with no
            ' caller, where a rethrow would end the process. SocketException and
            ' ObjectDisposedException are dropped without raising this event.
            Dim e As New ExceptionEventArgs(Ex)
            RaiseEvent ExceptionThrown(Me, e)
        Finally
            ' A read is re-armed only when bytes arrived, even if a handler threw.
            ' Zero, or a failure before EndReceive returned, disposes the connection.
            If BufLen > 0 Then
                InitReadRecursion()                    'Chiamata ricorsiva
            Else
                Dispose()
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Returns a copy of the unread bytes and empties the buffer, which also resumes a read that
    ''' was paused on a full buffer; with nothing held, ReDim to -1 yields an empty array.
    ''' </summary>
    Public ReadOnly Property ReceivedBytes() As Byte()
        Get
            'Array che contiene i byte che sono arrivati e non sono ancora stati processati
            SyncLock (RXBufferLock)
                ReDim ReceivedBytes(RXBufLength - 1)
                Array.Copy(RXBuffer, 0, ReceivedBytes, 0, RXBufLength)
                ReceivedBufferClear()
            End SyncLock
        End Get
    End Property

    Public ReadOnly Property ReceivedString() As String
        Get
            'Array che contiene i byte che sono arrivati e non sono ancora stati processati
            SyncLock (RXBufferLock)
                Dim RX As Byte() = ReceivedBytes()
                ' ASCII decoding turns bytes above 127 into '?'; ReceivedBytes has already drained
                ' the buffer, so the clear below finds it empty.
                ReceivedString = System.Text.Encoding.ASCII.GetString(RX)
                ReceivedBufferClear()
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Resets the held length to zero; if the read loop had stopped on a full buffer, it is
    ''' re-armed outside the lock unless the connection is disposed.
    ''' </summary>
    Public Sub ReceivedBufferClear()
        Dim ResumeRead As Boolean
        SyncLock (RXBufferLock)
            RXBufLength = 0
            ResumeRead = RXReadPaused
            RXReadPaused = False
        End SyncLock
        If ResumeRead AndAlso Not IsDisposed Then InitReadRecursion()
    End Sub

    ''' <summary>
    ''' Copies all 4096 bytes, including stale bytes beyond ReceivedCount, and drains nothing.
    ''' </summary>
    Public ReadOnly Property ReceivedBuffer() As Byte()
        Get
            Dim TmpBuf(RXBuffer.Length - 1) As Byte
            SyncLock (RXBufferLock)
                Array.Copy(RXBuffer, TmpBuf, RXBuffer.Length)
            End SyncLock
            Return TmpBuf
        End Get
    End Property

    Public ReadOnly Property ReceivedCount() As Integer
        Get
            Return RXBufLength
        End Get
    End Property

    ''' <summary>
    ''' Starts an asynchronous send of the whole array; OnWrite finishes it using the buffer and
    ''' socket carried in WriteState, and a failure to start goes to ExceptionThrown instead of
    ''' being thrown.
    ''' </summary>
    Public Sub Send(ByVal Buffer() As Byte)
        Try
            Sock.BeginSend(Buffer, 0, Buffer.GetLength(0), SocketFlags.None, AddressOf OnWrite, New WriteState(Buffer, Sock))
        Catch SendEx As Exception
            RaiseEvent ExceptionThrown(Me, New ExceptionEventArgs(SendEx))
        End Try
    End Sub

    Public Sub Send(ByVal StrBuffer As String)
        ' Characters outside ASCII are encoded as '?'.
        Dim Buffer() As Byte = System.Text.Encoding.ASCII.GetBytes(StrBuffer.ToCharArray())
        Send(Buffer)
    End Sub

    ''' <summary>
    ''' Blocks in Socket.Send; the sent delegate gets True to mark a synchronous send, and errors go
    ''' to ExceptionThrown.
    ''' </summary>
    Public Sub SyncSend(ByVal Buffer() As Byte)
        Try
            Sock.Send(Buffer)
            OnSend(Buffer, True)

            OnDataSentAction(Me, Buffer, True)
        Catch SendEx As Exception
            RaiseEvent ExceptionThrown(Me, New ExceptionEventArgs(SendEx))
        End Try
    End Sub

    Public Sub SyncSend(ByVal StrBuffer As String)
        Dim Buffer() As Byte = System.Text.Encoding.ASCII.GetBytes(StrBuffer.ToCharArray())
        SyncSend(Buffer)
    End Sub

    ''' <summary>
    ''' Closes the socket if it is connected, calls the disconnect delegate without raising the
    ''' Disconnect event, and disposes.
    ''' </summary>
    Public Sub Close()
        Try
            If Sock.Connected Then Sock.Close()
        Catch EX As Exception
            RaiseEvent ExceptionThrown(Me, New ExceptionEventArgs(EX))
        End Try
        OnDisconnectAction(Me)
        Dispose()
    End Sub

    ''' <summary>
    ''' Send completion on a pool thread; the sent delegate gets False to mark an asynchronous send,
    ''' and any error, including a socket closed meanwhile, goes to ExceptionThrown.
    ''' </summary>
    Protected Sub OnWrite(ByVal ar As IAsyncResult)
        Try
            Dim state As WriteState = CType(ar.AsyncState, WriteState)
            state.Socket.EndSend(ar)
            OnSend(state.SentBuffer, False)
            OnDataSentAction(Me, state.SentBuffer, False)
        Catch EX As Exception
            RaiseEvent ExceptionThrown(Me, New ExceptionEventArgs(EX))
        End Try
    End Sub

    ''' <summary>
    ''' Lets OnWrite end the send without reading the Sock field, which Dispose may set to Nothing.
    ''' </summary>
    Private Class WriteState
        Public ReadOnly SentBuffer() As Byte
        Public ReadOnly Socket As Socket
        Public Sub New(ByRef Buffer() As Byte, ByRef Sock As Socket)
            SentBuffer = Buffer
            Socket = Sock
        End Sub
    End Class

    Public Sub Dispose() Implements System.IDisposable.Dispose
        If Not Sock Is Nothing Then
            If Sock.Connected = True Then
                Sock.Close()
                Sock = Nothing
            Else
                Sock.Close()
            End If
        End If
        ' Once set, ReceivedBufferClear no longer re-arms reads.
        IsDisposed = True
    End Sub

End Class
