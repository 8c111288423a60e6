Imports System.Net
Imports System.Net.Sockets
Imports System.Timers
Imports System.Threading

''' <summary>
''' TCP transport for a terminal. Address holds "HOST" or "HOST:PORT", and every endpoint, port or
''' IP value is derived from it each time it is read.
''' </summary>
Public Class ZTermTCP
    Inherits ZTerm

    Public Const StandardPort As Integer = 4370
    Private pSocket As Socket
    ''' <summary>
    ''' Cleared before the socket is closed, so receive callbacks that complete during or after the
    ''' close stop without reading or re-arming.
    ''' </summary>
    Private SocketAlive As Boolean = False

    ''' <summary>
    ''' Set by ConnectCallback to end the bounded wait in OnCommConnect.
    ''' </summary>
    Private ConnectEvent As ManualResetEvent = New ManualResetEvent(False)

    Private Sub CommonInit(Optional SourceTerm As ZTerm = Nothing)
        If SourceTerm IsNot Nothing Then CopyRequestedDataFrom(SourceTerm)
    End Sub


    Public Sub New(Optional SourceTerm As ZTerm = Nothing)
        MyBase.New()
        '--- Comune a tutti i costruttori
        CommonInit(SourceTerm)

        ' The exact type must match. A subclass of either transport does not pass on its Address
        ' here. A ZTermUDP source does, so a clone can switch transport and keep the same terminal
        ' address.
        If SourceTerm IsNot Nothing Then
            If SourceTerm.GetType Is GetType(ZTermTCP) Then
                Address = SourceTerm.Address
            ElseIf SourceTerm.GetType Is GetType(ZTermUDP) Then
                Address = SourceTerm.Address
            End If
        End If
    End Sub

    Public Sub New(Address As String, Optional SourceTerm As ZTerm = Nothing)
        MyBase.New()
        Me.Address = Address
        ' Only a trailing standard port is stripped. "host:5000" is kept as given, and the cut is
        ' made at the first colon.
        If Me.Address.EndsWith(":" & StandardPort) Then Me.Address = Me.Address.Substring(0, Me.Address.IndexOf(":"))
        '--- Comune a tutti i costruttori
        CommonInit(SourceTerm)
    End Sub


    Public Sub New(EndPoint As IPEndPoint, Optional SourceTerm As ZTerm = Nothing)
        MyBase.New()
        Me.EndPoint = EndPoint
        '--- Comune a tutti i costruttori
        CommonInit(SourceTerm)
    End Sub


    ' Return TCP EndPoint
    Public Property EndPoint As IPEndPoint
        Set(value As IPEndPoint)
            ' IPEndPoint.ToString gives "a.b.c.d:port". A standard-port endpoint keeps only the
            ' IP, and any other port keeps the full text.
            If value.ToString.EndsWith(":" & StandardPort.ToString) Then
                Address = value.Address.ToString
            Else
                Address = value.ToString
            End If
        End Set

        Get
            Dim Address As String
            Dim Port As Integer = 0
            Dim IP As IPAddress = Nothing

            ' More than one colon throws, because Split must yield exactly HOST and PORT. A
            ' non-numeric port fails in Integer.Parse.
            If Me.Address.IndexOf(":") >= 0 Then
                Dim Arr() As String = Me.Address.Split(":"c)
                If Arr.Length <> 2 Then Throw New ArgumentException("Address not specified in ""ADDRESS:PORT"" or ""ADDRESS""")

                Address = Arr(0).Trim
                Port = Integer.Parse(Arr(1))
            Else
                Address = Me.Address
                Port = StandardPort
            End If

            ' A host name is looked up through DNS on every read and the first returned IPv4 address
            ' is used. Each Port or IPAddress access can therefore block on DNS.
            If Not System.Net.IPAddress.TryParse(Address, IP) Then
                Dim Entry As IPHostEntry = Dns.GetHostEntry(Address)
                ' The socket is IPv4 only, so the first IPv4 address is taken
                If Entry.AddressList IsNot Nothing Then IP = Entry.AddressList.FirstOrDefault(Function(A) A.AddressFamily = AddressFamily.InterNetwork)
                If IP Is Nothing Then
                    Throw New ArgumentException("Address """ & Address & """ cannot be resolved to an IP address")
                End If
            End If
            Return New System.Net.IPEndPoint(IP, Port)
        End Get
    End Property

    ' TCP Port
    Public Property Port As Integer
        Set(value As Integer)
            If value = StandardPort Then
                Address = EndPoint.Address.ToString
            Else
                Address = EndPoint.Address.ToString & ":" & value.ToString
            End If
        End Set

        Get
            Return EndPoint.Port
        End Get
    End Property

    ' TCP IP Address
    Public Property IPAddress As IPAddress
        Set(value As IPAddress)
            ' The current port is kept. The ":port" suffix is written only when it differs from
            ' the standard one.
            Dim Port As Integer = EndPoint.Port
            If Port = StandardPort Then
                Address = value.ToString
            Else
                Address = value.ToString & ":" & Port.ToString
            End If
        End Set

        Get
            Return EndPoint.Address
        End Get
    End Property

    Public Overloads Function Connect() As Boolean
        ' Fails before any socket is created. Without an Address the EndPoint getter could not
        ' resolve anything.
        If Me.Address Is Nothing OrElse Me.Address = "" Then Throw New ArgumentNullException("Address")

        Return CBool(MyBase.Connect(0))
    End Function

    Public Overloads Function Connect(Address As String, Port As Integer) As Boolean
        ' IPAddress.Parse accepts only a literal IP here and throws on a host name. Use the
        ' Address property for names.
        Me.EndPoint = New IPEndPoint(System.Net.IPAddress.Parse(Address), Port)
        Return CBool(MyBase.Connect(0))
    End Function


    Protected Overrides Sub OnRegisterEvents(Value As Boolean)
    End Sub


    Protected Overrides Function OnSend(Packet As ZPacket) As ZPacket
        If Packet.Protocol <> ZPacket.ProtocolEnum.TCP Then Packet.Protocol = ZPacket.ProtocolEnum.TCP

        '--- Esistenza Socket
        If pSocket Is Nothing Then Throw New ZTermCommException()

        Dim B() As Byte = Packet.GetRawBuf

        ' Packets still waiting in PacketsBuf from before this send are taken out and only logged.
        ' They are not delivered as replies.
        Dim PktBuf() As ZPacket = Nothing
        If PacketsBuf.TryDequeue(0, PktBuf) Then
            For Each Pkt In PktBuf
                AddLog(ZTerm.LogType.LOG, "Trovato pacchetto nel buffer durante pulizia prima dell'invio. Segue dettaglio pacchetto:" & vbCrLf & Pkt.ToString)
            Next
        End If

        ' The send is asynchronous and the packet is returned before it is on the wire. Send
        ' failures show up only in SendCallback, which disconnects.
        pSocket.BeginSend(B, 0, B.Length, SocketFlags.None, AddressOf SendCallback, pSocket)

        Return Packet
    End Function

    ''' <summary>
    ''' True only when the four fixed marker bytes start at Offset. A buffer too short to hold them
    ''' gives False.
    ''' </summary>
    Private Function CheckTCPHeader(Buf() As Byte, Offset As Integer) As Boolean
        If Buf.Length < (Offset + 4) Then Return False

        Return (Buf(Offset) = &H50 AndAlso Buf(Offset + 1) = &H50 AndAlso Buf(Offset + 2) = &H82 AndAlso Buf(Offset + 3) = &H7D)
    End Function

    ''' <summary>
    ''' Returns the index of the first marker at or after StartOffset, or -1. Length is the count of
    ''' valid bytes, not the array size.
    ''' </summary>
    Private Function FindTCPHeader(Buf() As Byte, Length As Integer, StartOffset As Integer) As Integer
        For I = StartOffset To Length - 5
            If Buf(I) = &H50 AndAlso Buf(I + 1) = &H50 AndAlso Buf(I + 2) = &H82 AndAlso Buf(I + 3) = &H7D Then Return I
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Frame layout: a 4-byte marker, then a little-endian Int32 length of the data that follows.
    ''' The whole frame is length + 8 bytes. With fewer than 8 bytes the function returns 0.
    ''' </summary>
    Private Function GetPacketLen(Buf() As Byte, Offset As Integer) As Integer
        '--- E' sufficiente avere i primi 8 byte (8 = 4 del TCPHeader + 4 per la len) ... per il resto devo prima ricevere tutto
        If Buf.Length < (Offset + 8) Then Return Nothing

        Return BitConverter.ToInt32(Buf, Offset + 4)
    End Function

    ''' <summary>
    ''' Sets ConnectEvent on success and on refusal alike. OnCommConnect tells them apart through
    ''' pSocket.Connected. An incomplete result leaves the event unset, so the wait runs out its
    ''' timeout.
    ''' </summary>
    Private Sub ConnectCallback(ar As IAsyncResult)
        Dim Socket As Socket = CType(ar.AsyncState, Socket)

        If Not ar.IsCompleted Then
            AddLog(ZTerm.LogType.ERR, "Connect non completato!")
            Exit Sub
        End If

        '--- Controllo Socket
        If Socket Is Nothing Then
            AddLog(ZTerm.LogType.ERR, "Socket nullo!")
            Disconnect(True)
            Exit Sub
        End If

        ConnectEvent.Set()

    End Sub

    ''' <summary>
    ''' Only checks completion and connection state. Any failure ends the connection through
    ''' Disconnect(True).
    ''' </summary>
    Private Sub SendCallback(ar As IAsyncResult)
        Dim Socket As Socket = CType(ar.AsyncState, Socket)

        If Not ar.IsCompleted Then
            AddLog(ZTerm.LogType.ERR, "Send non completata!")
            Disconnect(True)
            Exit Sub
        End If

        '--- Controllo Socket
        If Socket Is Nothing Then
            AddLog(ZTerm.LogType.ERR, "Socket nullo!")
            Disconnect(True)
            Exit Sub
        End If

        If Not Socket.Connected Then
            AddLog(ZTerm.LogType.INFO, "Socket trovato chiuso al completamento asincrono di Send. Chiudo connessione")
            Disconnect(True)
        End If
    End Sub


    '--- Ricezione asincrona sul socket
    '    • Kill del loop asincrono di invio: Socket nullo.
    '    • La sorgente NON è il socket di invio quando esso è stato chiuso
    '        e subito dopo riaperto. La ricezione sul vecchio socket ancora attiva
    '        avrebbe riarmato il nuovo loop di ricezione asincrona, inserendo una coda
    '        errata e irrecuperabile nel buffer di ricezione del tcp!
    Private Sub ReceiveCallback(ar As IAsyncResult)
        ' Each connection gets its own state object holding the socket, the receive buffer and
        ' RXOffset, the count of valid bytes. Bytes of a frame that is not yet complete stay at
        ' the start of the buffer between callbacks.
        Dim ZTermSocketAsyncState As ZTermSocketAsyncState = CType(ar.AsyncState, ZTermSocketAsyncState)
        Dim Socket As Socket = ZTermSocketAsyncState.Socket
        Dim BytesReceived As Integer
        Dim TCPOffset As Integer
        Dim CanReArm As Boolean = True

        ' Exit Sub inside the Try still runs the Finally block, which re-arms only while this
        ' state's socket is still current and alive.
        If Not ar.IsCompleted Then Exit Sub

        '--- Esistenza Socket
        If Not SocketAlive OrElse Socket Is Nothing OrElse Socket IsNot pSocket Then Exit Sub

        Try

            '--- Controllo Socket connesso
            If Not Socket.Connected Then
                Disconnect(True)
                Exit Sub
            End If

            '--- Rileva quanti dati ha ricevuto e li aggiunge al buffer dei dati da leggere
            BytesReceived = Socket.EndReceive(ar)
            '--- Zero byte su TCP: il terminale ha chiuso la connessione
            If BytesReceived = 0 Then
                Disconnect(True)
                Exit Sub
            End If
            ' New bytes were written at RXOffset by the previous BeginReceive, so they follow on
            ' from any partial frame.
            ZTermSocketAsyncState.RXOffset += BytesReceived

            '--- Analisi TCP
            Do
                ' Each pass either delivers one frame, drops bytes to re-align on a marker, or
                ' stops to wait for more data.
                If ZTermSocketAsyncState.RXOffset = 0 Then Exit Do

                If CheckTCPHeader(ZTermSocketAsyncState.RXBuffer, 0) Then

                    '--- Servono almeno 8 byte ricevuti per leggere la lunghezza del pacchetto
                    If ZTermSocketAsyncState.RXOffset < 8 Then Exit Do

                    Dim PacketLen As Integer = GetPacketLen(ZTermSocketAsyncState.RXBuffer, 0)

                    ' A length that could never fit in the buffer means the marker was a false
                    ' match. The search restarts from index 1 so that the same marker is not found
                    ' again.
                    If PacketLen < 0 OrElse PacketLen > ZTermSocketAsyncState.RXBuffer.Length - 8 Then
                        '--- Lunghezza non valida: scarta l'header e cerca il successivo header TCP nel buffer
                        TCPOffset = FindTCPHeader(ZTermSocketAsyncState.RXBuffer, ZTermSocketAsyncState.RXOffset, 1)
                        If TCPOffset > -1 Then
                            Array.Copy(ZTermSocketAsyncState.RXBuffer, TCPOffset, ZTermSocketAsyncState.RXBuffer, 0, ZTermSocketAsyncState.RXOffset - TCPOffset)
                            ZTermSocketAsyncState.RXOffset -= TCPOffset
                        Else
                            ZTermSocketAsyncState.RXOffset = 0
                        End If
                        Continue Do
                    End If

                    ' The frame is still incomplete. Its bytes stay in place and the re-arm
                    ' appends after them.
                    If ZTermSocketAsyncState.RXOffset < (PacketLen + 8) Then Exit Do

                    '--- Ricevuto completamente un pacchetto
                    OnReceive(New ZPacket(ZTermSocketAsyncState.RXBuffer, PacketLen + 8, ZTermSocketAsyncState.RemoteEndPoint, ZPacket.ProtocolEnum.TCP))

                    ' Example: RXOffset 30 and PacketLen 12 give a 20-byte frame. The remaining 10
                    ' bytes move to index 0 and RXOffset becomes 10.
                    If ZTermSocketAsyncState.RXOffset > (PacketLen + 8) Then
                        '--- Copia i byte rimasti dopo l'ultimo pacchetto ricevuto all'inizio del buffer
                        Array.Copy(ZTermSocketAsyncState.RXBuffer, PacketLen + 8, ZTermSocketAsyncState.RXBuffer, 0, ZTermSocketAsyncState.RXOffset - (PacketLen + 8))
                        ZTermSocketAsyncState.RXOffset -= (PacketLen + 8)
                    Else
                        '--- Svuota il buffer, l'ultimo pacchetto ricevuto partiva esattamente subito dopo quello precedente
                        ZTermSocketAsyncState.RXOffset = 0
                    End If

                Else
                    '--- Il buffer non inizia con un header TCP: cerca l'header TCP nel buffer
                    TCPOffset = FindTCPHeader(ZTermSocketAsyncState.RXBuffer, ZTermSocketAsyncState.RXOffset, 0)
                    ' Bytes before the first marker cannot belong to a frame, so they are dropped
                    ' and the marker is moved to index 0.
                    If TCPOffset > -1 Then
                        '--- Header TCP trovato: fissa il pacchetto al nuovo inizio del buffer
                        Array.Copy(ZTermSocketAsyncState.RXBuffer, TCPOffset, ZTermSocketAsyncState.RXBuffer, 0, ZTermSocketAsyncState.RXOffset - TCPOffset)
                        ZTermSocketAsyncState.RXOffset -= TCPOffset
                    Else
                        '--- Header TCP non trovato: elimina i byte inutilizzabili 
                        ' SHOULD_NEVER_HAPPEN
                        ZTermSocketAsyncState.RXOffset = 0
                    End If
                End If
            Loop

        Catch ex As ObjectDisposedException
            ' After any failure the loop is not re-armed. The connection is torn down instead.
            CanReArm = False
            OnUnexpectedError(New UnexpectedErrorEventArgs(ex, "ZTermTCP.ReceiveAsync", False))
            AddLog(LogType.ERR, "Errore ZTermTCP.ReceiveAsync: " & ex.ToString)
            Disconnect(True)

        Catch ex As System.Net.Sockets.SocketException
            CanReArm = False
            OnUnexpectedError(New UnexpectedErrorEventArgs(ex, "ZTermTCP.ReceiveAsync", True))
            AddLog(LogType.ERR, "Errore ZTermTCP.ReceiveAsync: " & ex.ToString)
            Disconnect(True)

        Catch ex As Exception
            CanReArm = False
            ' ECCEZIONE, fa disconnettere anche nel caso in cui è UDP!
            OnUnexpectedError(New UnexpectedErrorEventArgs(ex, "ZTermTCP.ReceiveAsync", True))
            AddLog(LogType.ERR, "Errore ZTermTCP.ReceiveAsync: " & SHA.ExceptionToString(ex))
            Disconnect(True)

        Finally
            ' Receiving resumes at RXOffset with only the free space after it, so a partial frame
            ' is kept. The identity check on pSocket keeps a callback from a closed socket from
            ' starting a second receive loop on a newly opened one.
            Try
                '--- Ri-Arma la ricezione asincrona SOLO se siamo ancora connessi!
                '    Altrimenti BeginReceive (immediatamente uscendo senza versare nulla)
                '    causerebbe un inutile ciclo di Disconnessioni ad alta frequenza.
                '--- 2012-08-06 Modifica: i controlli su SocketAlive e pSocket impediscono che
                '    si riarmi il receive su un socket "ex"; quello vecchio potrebbe essere
                '    stato richiuso e subito Reopenato....
                '    il "ReceiveCallback ha sempre passato il Socket come "AsyncState",
                '    ma non lo ha MAI verificato... alla disconnessione vera e propria,
                '    quello vecchio non viene mai "liberato" e distrutto fino a che
                '    dal vecchio non si lascia la funzione con LO STESSO AR.
                '    Quando poi viene letto l'ar.AsyncState qui sotto, nel frattempo
                '    il socket vecchio è già fratello, il nuovo, immediatamente aperto dopo.
                If CanReArm AndAlso pSocket IsNot Nothing AndAlso pSocket Is ZTermSocketAsyncState.Socket AndAlso SocketAlive Then pSocket.BeginReceive(ZTermSocketAsyncState.RXBuffer, ZTermSocketAsyncState.RXOffset, ZTermSocketAsyncState.RXBuffer.Length - ZTermSocketAsyncState.RXOffset, SocketFlags.None, AddressOf ReceiveCallback, ZTermSocketAsyncState)

            Catch ex As ObjectDisposedException
                OnUnexpectedError(New UnexpectedErrorEventArgs(ex, "ZTermTCP.ReceiveAsync.BeginReceive", False))
                AddLog(LogType.ERR, "Errore riarmo ZTermTCP.ReceiveAsync: " & ex.ToString)
                Disconnect(True)

            Catch ex As Exception
                OnUnexpectedError(New UnexpectedErrorEventArgs(ex, "ZTermTCP.ReceiveAsync.BeginReceive", True))
                AddLog(LogType.ERR, "Errore riarmo ZTermTCP.ReceiveAsync: " & SHA.ExceptionToString(ex))
                Disconnect(True)
            End Try
        End Try
    End Sub

    Protected Overrides Function OnCommConnect() As Boolean
        Try

            ' A new socket is made on every connect. A ZTermSocketAsyncState built for an earlier
            ' socket can then never match pSocket.
            pSocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            pSocket.Blocking = False
            pSocket.ExclusiveAddressUse = True
            pSocket.DontFragment = True

            '--- Gestione connessione con Timeout
            ConnectEvent.Reset()
            pSocket.BeginConnect(EndPoint, AddressOf ConnectCallback, pSocket)
            ' The connect is bounded by pTimeoutMSec. On timeout or refusal Disconnect(True)
            ' closes the half-open socket.
            If ConnectEvent.WaitOne(pTimeoutMSec) Then
                If pSocket.Connected Then
                    '--- Connessione completata ... e con controllore connesso

                    SocketAlive = True
                    Dim Ar As New ZTermSocketAsyncState(pSocket, EndPoint)
                    pSocket.BeginReceive(Ar.RXBuffer, Ar.RXOffset, Ar.RXBuffer.Length - Ar.RXOffset, SocketFlags.None, AddressOf ReceiveCallback, Ar)

                    Return True
                Else
                    AddLog(LogType.INFO, "Connessione non completata. Probabile rifiuto dell'host remoto.")
                    Disconnect(True)
                    Return False
                End If
            Else
                AddLog(LogType.INFO, "Connessione non completata dopo l'intervallo di timeout configurato di " & TimeoutMSec.ToString("N0") & " mSec. Connessione fallita")
                Disconnect(True)
                Return False
            End If
        Catch ex As Exception
            OnUnexpectedError(New UnexpectedErrorEventArgs(ex, "OnCommConnect", True))
            AddLog(LogType.ERR, "Errore connessione: " & SHA.GetExceptionMessage(ex))
            Disconnect(True)
            Return False
        End Try

    End Function

    Protected Overrides Function OnCommDisconnect() As Boolean
        ' Taken once: a receive callback failing on the closing socket disconnects at the same time
        Dim Socket As Socket = System.Threading.Interlocked.Exchange(pSocket, Nothing)
        If Socket IsNot Nothing Then
            ' Cleared before Close so that callbacks completing with ObjectDisposedException or
            ' with no data do not re-arm.
            SocketAlive = False
            Socket.Close()
            Socket.Dispose()
            Return True
        Else
            ' No socket means there was nothing to close.
            Return False
        End If
    End Function

    Public Overrides ReadOnly Property URI As String
        Get
            Return String.Format("TCP://{0}", Address)
        End Get
    End Property

    Protected Overrides Function OnClone() As Object
        Return New ZTermTCP(Me)
    End Function

End Class


''' <summary>
''' UDP transport. Each received datagram is passed on as one whole packet, and a timer sends a
''' keep-alive every 30 seconds while connected.
''' </summary>
Public Class ZTermUDP
    Inherits ZTerm

    Public Const StandardPort As Integer = 4370
    Private pSocket As Socket
    Private SocketAlive As Boolean = False
    Private WithEvents KeepAliveTimer As Timers.Timer
    Private RxBuffer() As Byte

    Private Sub CommonInit(Optional SourceTerm As ZTerm = Nothing)
        ' Created in every constructor. OnCommConnect and OnCommDisconnect start and stop it.
        KeepAliveTimer = New Timers.Timer(30 * 1000)    ' 30"
        KeepAliveTimer.AutoReset = True
        If SourceTerm IsNot Nothing Then CopyRequestedDataFrom(SourceTerm)
    End Sub

    Public Sub New(Optional SourceTerm As ZTerm = Nothing)
        MyBase.New()
        '--- Comune a tutti i costruttori
        CommonInit(SourceTerm)

        If SourceTerm IsNot Nothing Then
            If SourceTerm.GetType Is GetType(ZTermUDP) Then
                Address = SourceTerm.Address
            ElseIf SourceTerm.GetType Is GetType(ZTermTCP) Then
                Address = SourceTerm.Address
            End If
        End If
    End Sub

    Public Sub New(Address As String, Optional SourceTerm As ZTerm = Nothing)
        MyBase.New()
        Me.Address = Address
        If Me.Address.EndsWith(":" & StandardPort) Then Me.Address = Me.Address.Substring(0, Me.Address.IndexOf(":"))
        '--- Comune a tutti i costruttori
        CommonInit(SourceTerm)
    End Sub


    Public Sub New(EndPoint As IPEndPoint, Optional SourceTerm As ZTerm = Nothing)
        MyBase.New()
        Me.EndPoint = EndPoint
        '--- Comune a tutti i costruttori
        CommonInit(SourceTerm)
    End Sub


    ' Return UDP EndPoint
    Public Property EndPoint As IPEndPoint
        Set(value As IPEndPoint)
            If value.ToString.EndsWith(":" & StandardPort.ToString) Then
                Address = value.Address.ToString
            Else
                Address = value.ToString
            End If
        End Set

        Get
            Dim Address As String
            Dim Port As Integer = 0
            Dim IP As IPAddress = Nothing

            If Me.Address.IndexOf(":") >= 0 Then
                Dim Arr() As String = Me.Address.Split(":"c)
                If Arr.Length <> 2 Then Throw New ArgumentException("Address not specified in ""ADDRESS:PORT"" or ""ADDRESS""")

                Address = Arr(0).Trim
                Port = Integer.Parse(Arr(1))
            Else
                Address = Me.Address
                Port = StandardPort
            End If

            If Not System.Net.IPAddress.TryParse(Address, IP) Then
                Dim Entry As IPHostEntry = Dns.GetHostEntry(Address)
                ' The socket is IPv4 only, so the first IPv4 address is taken
                If Entry.AddressList IsNot Nothing Then IP = Entry.AddressList.FirstOrDefault(Function(A) A.AddressFamily = AddressFamily.InterNetwork)
                If IP Is Nothing Then
                    Throw New ArgumentException("Address """ & Address & """ cannot be resolved to an IP address")
                End If
            End If
            Return New System.Net.IPEndPoint(IP, Port)
        End Get
    End Property

    ' UDP Port
    Public Property Port As Integer
        Set(value As Integer)
            If value = StandardPort Then
                Address = EndPoint.Address.ToString
            Else
                Address = EndPoint.Address.ToString & ":" & value.ToString
            End If
        End Set

        Get
            Return EndPoint.Port
        End Get
    End Property

    ' UDP IP Address
    Public Property IPAddress As IPAddress
        Set(value As IPAddress)
            Dim Port As Integer = EndPoint.Port
            If Port = StandardPort Then
                Address = value.ToString
            Else
                Address = value.ToString & ":" & Port.ToString
            End If
        End Set

        Get
            Return EndPoint.Address
        End Get
    End Property

    Public Overloads Function Connect() As Boolean
        If Me.Address Is Nothing OrElse Me.Address = "" Then Throw New ArgumentNullException("Address")

        Return CBool(MyBase.Connect(0))
    End Function

    Public Overloads Function Connect(Address As String, Port As Integer) As Boolean
        Me.EndPoint = New IPEndPoint(System.Net.IPAddress.Parse(Address), Port)
        Return CBool(MyBase.Connect(0))
    End Function


    Protected Overrides Sub OnRegisterEvents(Value As Boolean)
    End Sub


    ''' <summary>
    ''' Unlike TCP, sending also needs SocketAlive, so a socket that is being torn down throws
    ''' ZTermCommException.
    ''' </summary>
    Protected Overrides Function OnSend(Packet As ZPacket) As ZPacket
        If Packet.Protocol <> ZPacket.ProtocolEnum.UDP Then Packet.Protocol = ZPacket.ProtocolEnum.UDP

        '--- Esistenza Socket / Connessione
        If Not SocketAlive OrElse pSocket Is Nothing Then Throw New ZTermCommException()

        Dim B() As Byte = Packet.GetRawBuf

        Dim PktBuf() As ZPacket = Nothing
        If PacketsBuf.TryDequeue(0, PktBuf) Then
            For Each Pkt In PktBuf
                AddLog(ZTerm.LogType.LOG, "Trovato pacchetto nel buffer durante pulizia prima dell'invio. Segue dettaglio pacchetto:" & vbCrLf & Pkt.ToString)
            Next
        End If

        ' Synchronous send. It needs no endpoint because the socket is connected to EndPoint in
        ' OnCommConnect.
        pSocket.Send(B)

        Return Packet
    End Function

    '--- Ricezione asincrona sul socket
    '    • Kill del loop asincrono di invio: Socket nullo.
    '    • La sorgente NON è il socket di invio quando esso è stato chiuso
    '        e subito dopo riaperto. La ricezione sul vecchio socket ancora attiva
    '        avrebbe riarmato il nuovo loop di ricezione asincrona, inserendo una coda
    '        errata e irrecuperabile nel buffer di ricezione del tcp!
    Private Sub ReceiveAsync(ar As IAsyncResult)
        ' The data is read from the RxBuffer field, not from the state object. One receive is
        ' always pending on that buffer.
        Dim ZTermSocketAsyncState As ZTermSocketAsyncState = CType(ar.AsyncState, ZTermSocketAsyncState)
        Dim Socket As Socket = ZTermSocketAsyncState.Socket
        Dim BytesReceived As Integer
        Dim Buf() As Byte
        Dim CanReArm As Boolean = True

        If Not ar.IsCompleted Then Exit Sub

        '--- Esistenza socket
        If Not SocketAlive OrElse Socket Is Nothing OrElse Socket IsNot pSocket Then Exit Sub

        Try
            '--- Rileva quanti dati ha ricevuto e li aggiunge al buffer dei dati da leggere
            BytesReceived = Socket.EndReceive(ar)
            If BytesReceived = 0 Then Exit Sub

            '--- Copia in un nuovo buffer il pacchetto (UDP va tutto in blocco)
            ReDim Buf(BytesReceived - 1)
            Array.Copy(RxBuffer, 0, Buf, 0, BytesReceived)

            OnReceive(New ZPacket(Buf, ZTermSocketAsyncState.RemoteEndPoint, ZPacket.ProtocolEnum.UDP))

        Catch ex As ObjectDisposedException
            CanReArm = False
            OnUnexpectedError(New UnexpectedErrorEventArgs(ex, "ZTermUDP.ReceiveAsync", False))
            AddLog(LogType.ERR, "Errore ZTermUDP.ReceiveAsync: " & SHA.ExceptionToString(ex))
            Disconnect(True)

        Catch ex As System.Net.Sockets.SocketException
            CanReArm = False
            OnUnexpectedError(New UnexpectedErrorEventArgs(ex, "ZTermUDP.ReceiveAsync", True))
            AddLog(LogType.ERR, "Errore ZTermUDP.ReceiveAsync: " & SHA.ExceptionToString(ex))
            Disconnect(True)

        Catch ex As Exception
            CanReArm = False
            OnUnexpectedError(New UnexpectedErrorEventArgs(ex, "ZTermUDP.ReceiveAsync", True))
            AddLog(LogType.ERR, "Errore ZTermUDP.ReceiveAsync: " & SHA.ExceptionToString(ex))
            Disconnect(True)

        Finally
            ' Every re-arm starts again at offset 0 with the full buffer, because datagrams are
            ' never joined together.
            Try
                '--- Ri-Arma la ricezione asincrona SOLO se siamo ancora connessi!
                '    Altrimenti BeginReceive (immediatamente uscendo senza versare nulla)
                '    causerebbe un inutile ciclo di Disconnessioni ad alta frequenza.
                '--- 2012-08-06 Modifica: i controlli su SocketAlive e pSocket impediscono che
                '    si riarmi il receive su un socket "ex"; quello vecchio potrebbe essere
                '    stato richiuso e subito Reopenato....
                '    il "ReceiveCallback ha sempre passato il Socket come "AsyncState",
                '    ma non lo ha MAI verificato... alla disconnessione vera e propria,
                '    quello vecchio non viene mai "liberato" e distrutto fino a che
                '    dal vecchio non si lascia la funzione con LO STESSO AR.
                '    Quando poi viene letto l'ar.AsyncState qui sotto, nel frattempo
                '    il socket vecchio è già fratello, il nuovo, immediatamente aperto dopo.
                If CanReArm AndAlso pSocket IsNot Nothing AndAlso pSocket Is ZTermSocketAsyncState.Socket AndAlso SocketAlive Then pSocket.BeginReceive(RxBuffer, 0, RxBuffer.Length, SocketFlags.None, AddressOf ReceiveAsync, ZTermSocketAsyncState)

            Catch ex As ObjectDisposedException
                OnUnexpectedError(New UnexpectedErrorEventArgs(ex, "ZTermUDP.ReceiveAsync.BeginReceive", False))
                AddLog(LogType.ERR, "Errore riarmo ZTermUDP.ReceiveAsync: " & SHA.ExceptionToString(ex))
                Disconnect(True)

            Catch ex As Exception
                OnUnexpectedError(New UnexpectedErrorEventArgs(ex, "ZTermUDP.ReceiveAsync.BeginReceive", True))
                AddLog(LogType.ERR, "Errore riarmo ZTermUDP.ReceiveAsync: " & SHA.ExceptionToString(ex))
                Disconnect(True)
            End Try
        End Try
    End Sub


    Protected Overrides Function OnCommConnect() As Boolean
        Try

            pSocket = New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)
            pSocket.Blocking = False
            pSocket.ExclusiveAddressUse = True
            pSocket.DontFragment = True
            pSocket.EnableBroadcast = False

            ' Connecting a UDP socket sets the default peer for Send and limits received datagrams
            ' to that peer.
            pSocket.Connect(EndPoint)

            SocketAlive = True
            Dim Ar As New ZTermSocketAsyncState(pSocket, EndPoint)
            ' 32 × 1024 = 32768 bytes. A larger datagram is cut short and raises a SocketException
            ' in EndReceive.
            ReDim RxBuffer(32 * 1024 - 1)
            pSocket.BeginReceive(RxBuffer, 0, RxBuffer.Length, SocketFlags.None, AddressOf ReceiveAsync, Ar)

            ' The timer has AutoReset, so it keeps firing every 30 s until OnCommDisconnect stops
            ' it.
            If KeepAliveTimer IsNot Nothing Then KeepAliveTimer.Start() ' 30 sec


            Return True
        Catch ex As Exception
            AddLog(LogType.ERR, "Errore connessione: " & SHA.GetExceptionMessage(ex))
            Return False
        End Try

    End Function

    Protected Overrides Function OnCommDisconnect() As Boolean
        If pSocket IsNot Nothing Then
            ' Stopped before the socket is closed, so a tick cannot send on a disposed socket.
            If KeepAliveTimer IsNot Nothing Then KeepAliveTimer.Stop()
            SocketAlive = False
            pSocket.Close()
            pSocket.Dispose()
            pSocket = Nothing
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub KeepAliveTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles KeepAliveTimer.Elapsed
        ' An empty datagram keeps the link alive. A failed send is only reported and does not
        ' disconnect.
        If pConnected AndAlso SocketAlive AndAlso pSocket IsNot Nothing Then
            Try
                pSocket.Send(New Byte() {}, SocketFlags.None)
            Catch ex As Exception
                OnUnexpectedError(New UnexpectedErrorEventArgs(ex, "ZTermUDP.KeepAliveTimer.Elapsed", False))
            End Try
        End If
    End Sub

    Public Overrides ReadOnly Property URI As String
        Get
            Return String.Format("UDP://{0}", Address)
        End Get
    End Property

    Protected Overrides Function OnClone() As Object
        Return New ZTermUDP(Me)
    End Function

    Public Overrides Property SynchroForm As System.Windows.Forms.Form
        Set(value As System.Windows.Forms.Form)
            ' With a form set, Elapsed is raised on that form's UI thread instead of a thread-pool
            ' thread.
            If KeepAliveTimer IsNot Nothing Then KeepAliveTimer.SynchronizingObject = value
            MyBase.SynchroForm = value
        End Set
        Get
            Return MyBase.SynchroForm
        End Get
    End Property

    '--- Asynchronous Receive
    Private Class ZTermUDPAsyncState
        ''' <summary>
        ''' Holds a UdpClient and its remote endpoint as the state of an asynchronous receive.
        ''' </summary>
        Public Client As UdpClient
        Public RemoteEndPoint As IPEndPoint

        Public Sub New(Client As UdpClient, RemoteEndPoint As IPEndPoint)
            Me.Client = Client
            Me.RemoteEndPoint = RemoteEndPoint
        End Sub
    End Class

End Class
