' Implements a terminal over a serial port that turns the incoming byte stream into packets.
' Address holds the port name and baud rate as "name@baud", and the PortName and BaudRate
' properties split and rebuild that string. OnCommConnect opens the port and allocates the receive
' buffer, and OnSend writes raw packet bytes. The DataReceived handler adds bytes to RxBuffer,
' realigns the buffer on the four-byte header 01 01 81 7E, and reads a 16-bit payload length. It
' then hands each complete frame of payload plus 8 bytes to OnReceive.
Imports System.Runtime.InteropServices.Marshal
Imports ZENMEFEN.SHA

Public Class ZTermSerial
    Inherits ZTerm

    Private Class ZTermSerialAsyncState
        Public Port As IO.Ports.SerialPort
        Public PortName As String

        Public Sub New(ByVal Port As IO.Ports.SerialPort, ByVal PortName As String)
            Me.Port = Port : Me.PortName = PortName
        End Sub
    End Class

    Public Const StandardBaudrate As Integer = 115200

#Region " Members "

    Private WithEvents pPort As IO.Ports.SerialPort
    ''' <summary>
    ''' Only the first RxBufferLen bytes are valid, and only the DataReceived handler moves them;
    ''' OnCommConnect allocates the buffer at 32768 bytes.
    ''' </summary>
    Private RxBuffer() As Byte
    Private RxBufferLen As Integer = 0

    Private Sub CommonInit(Optional ByVal SourceTerm As ZTerm = Nothing)
        If SourceTerm IsNot Nothing Then CopyRequestedDataFrom(SourceTerm)
    End Sub

#End Region

#Region " Constructors "
    Public Sub New(Optional ByVal SourceTerm As ZTerm = Nothing)
        MyBase.New()
        CommonInit(SourceTerm)
    End Sub

    Public Sub New(ByVal Address As String, Optional ByVal SourceTerm As ZTerm = Nothing)
        MyBase.New()
        Me.Address = Address
        CommonInit(SourceTerm)
    End Sub
#End Region

    Public Property PortName() As String
        Get
            ' For "COM3@9600" this returns "COM3"; if the address has no "@", the whole address is
            ' the port name.
            If Address.Contains("@") Then
                Return Address.Substring(0, Address.IndexOf("@"))
            Else
                Return Address
            End If
        End Get
        Set(ByVal value As String)
            ' The current baud rate is read before Address is rewritten, so renaming the port
            ' keeps it; an address without "@" gets 115200 appended.
            Dim BaudRate As Integer = Me.BaudRate
            Me.Address = value & "@" & CStr(BaudRate)
        End Set
    End Property

    Public Property BaudRate() As Integer
        Get
            If Address.Contains("@") Then
                ' If the text after "@" is not numeric, CInt throws.
                Return CInt(Address.Substring(Address.IndexOf("@") + 1))
            Else
                Return StandardBaudrate
            End If
        End Get
        Set(ByVal value As Integer)
            Me.Address = PortName & "@" & CStr(value)
        End Set
    End Property

    Public Overloads Function Connect() As Boolean
        ' A missing or empty address is rejected here, before the base Connect runs.
        If Me.Address Is Nothing OrElse Me.Address = "" Then
            Throw New ArgumentNullException("Address")
        Else
            Return CBool(Connect(0))
        End If
    End Function
    Public Overloads Function Connect(ByVal PortName As String, Optional ByVal BaudRate As Integer = StandardBaudrate) As Boolean
        Me.Address = PortName & "@" & CStr(BaudRate)
        Return CBool(Connect(0))
    End Function

    Protected Overrides Sub OnRegisterEvents(ByVal Value As Boolean)
    End Sub

    Protected Overrides Function OnSend(ByVal Packet As ZPacket) As ZPacket
        If Packet.Protocol <> ZPacket.ProtocolEnum.Serial Then Packet.Protocol = ZPacket.ProtocolEnum.Serial

        If Me.pPort Is Nothing OrElse Not Me.pPort.IsOpen Then Throw New ZTermCommException(ZTermCommException.ErrorEnum.NotConnected)

        Dim Buf() As Byte = Packet.GetRawBuf

        Dim sp() As ZPacket = Nothing
        ' Packets still queued under NoCommand are removed before the send and only logged, so
        ' they are not left in the buffer alongside the reply.
        If PacketsBuf.TryDequeue(ZPacket.CommandEnum.NoCommand, sp) Then
            For Each p In sp
                AddLog(LogType.LOG, "Trovato pacchetto nel buffer durante pulizia prima dell'invio. Segue dettaglio pacchetto:" & vbCrLf & p.ToString)
            Next
        End If

        Me.pPort.Write(Buf, 0, Buf.Length)

        Return Packet
    End Function

    Protected Overrides Function OnCommConnect() As Boolean
        Try
            ' The port uses 8 data bits, no parity and one stop bit; a threshold of 1 raises
            ' DataReceived as soon as any byte arrives.
            pPort = New IO.Ports.SerialPort(PortName, BaudRate, IO.Ports.Parity.None, 8, IO.Ports.StopBits.One)
            ' The buffer has 32768 bytes, so the largest frame accepted is an 8-byte header plus
            ' 32760 payload bytes.
            ReDim RxBuffer(32767)
            pPort.ReceivedBytesThreshold = 1
            pPort.Open()

            Return True
        Catch ex As Exception
            AddLog(LogType.ERR, "Errore connessione: " & GetExceptionMessage(ex))
            Return False
        End Try
    End Function

    Protected Overrides Function OnCommDisconnect() As Boolean
        If Me.pPort IsNot Nothing Then
            ' Dispose always runs, and clearing pPort makes OnSend throw NotConnected afterwards.
            If Me.pPort.IsOpen Then Me.pPort.Close()
            Me.pPort.Dispose()
            Me.pPort = Nothing
            Return True
        Else
            Return False
        End If
    End Function

    Public Overrides ReadOnly Property URI() As String
        Get
            Return String.Format("SER://{0}", Address)
        End Get
    End Property

    Protected Overrides Function OnClone() As Object
        Return New ZTermSerial(Me)
    End Function

    Private Function CheckSerialHeader(ByVal Buf() As Byte, ByVal Offset As Integer) As Boolean
        ' Four bytes must exist from Offset; the check is against the array length, not against
        ' RxBufferLen.
        If Buf.Length < Offset + 4 Then
            Return False
        Else
            Return Buf(Offset) = &H1 AndAlso Buf(Offset + 1) = &H1 AndAlso Buf(Offset + 2) = &H81 AndAlso Buf(Offset + 3) = &H7E
        End If
    End Function
    Private Function FindSerialHeader(ByVal Buf() As Byte, ByVal Length As Integer, ByVal StartOffset As Integer) As Integer
        ' The last start tried is Length - 4. It returns -1 when no header is found.
        For Idx As Integer = StartOffset To Length - 4
            If Buf(Idx) = 1 AndAlso Buf(Idx + 1) = 1 AndAlso Buf(Idx + 2) = &H81 AndAlso Buf(Idx + 3) = &H7E Then
                Return Idx
            End If
        Next
        Return -1
    End Function
    Private Function GetPacketLen(ByVal Buf() As Byte, ByVal Offset As Integer) As Integer
        ' The header has 8 bytes in total: the 4 marker bytes, an Int16 payload length at offsets
        ' 4–5 in machine byte order, and 2 more bytes.
        If Buf.Length < Offset + 8 Then
            Return 0
        Else
            Return BitConverter.ToInt16(Buf, Offset + 4)
        End If
    End Function

    Private Sub pPort_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles pPort.DataReceived
        Try
            If Not Me.pPort.IsOpen Then
                Disconnect(True)
                Exit Sub
            End If

            ' No more is read than the free space allows; when the buffer is full, the count is 0
            ' and the unread bytes stay in the port.
            Dim ByteDaLeggere As Integer = Math.Min(Me.pPort.BytesToRead, RxBuffer.Length - RxBufferLen)
            If ByteDaLeggere <= 0 Then Exit Sub
            RxBufferLen += Me.pPort.Read(RxBuffer, RxBufferLen, ByteDaLeggere)

            Dim FoundSerialHeader As Boolean = False
            While True
                If CheckSerialHeader(RxBuffer, 0) Then
                    FoundSerialHeader = True
                Else
                    ' The search starts at 1 because offset 0 failed. With a header at 5 and 20
                    ' valid bytes, 15 bytes move to the front and RxBufferLen becomes 15.
                    Dim SerialHeaderStartOffset As Integer = FindSerialHeader(RxBuffer, RxBufferLen, 1)
                    If SerialHeaderStartOffset > -1 Then
                        Array.Copy(RxBuffer, SerialHeaderStartOffset, RxBuffer, 0, RxBufferLen - SerialHeaderStartOffset)
                        RxBufferLen -= SerialHeaderStartOffset
                        FoundSerialHeader = True
                    Else
                        ' Without a header, bytes are kept while fewer than 16384 are valid, since
                        ' a header may be split across reads; beyond that, everything is
                        ' discarded.
                        If RxBufferLen < RxBuffer.Length \ 2 Then Exit While
                        RxBufferLen = 0
                    End If
                End If

                If FoundSerialHeader Then
                    If RxBufferLen < 8 Then Exit While
                    Dim PacketLen As Integer = GetPacketLen(RxBuffer, 0)
                    ' A length above 32767 reads as negative, and any frame that could never fit
                    ' is treated as a false header. One byte is dropped and the search starts
                    ' again.
                    If PacketLen < 0 OrElse PacketLen + 8 > RxBuffer.Length Then
                        Array.Copy(RxBuffer, 1, RxBuffer, 0, RxBufferLen - 1)
                        RxBufferLen -= 1
                        FoundSerialHeader = False
                        Continue While
                    End If
                    ' With PacketLen 10, a frame needs 18 bytes. If 25 are valid, the first 18
                    ' become a packet, the other 7 move to the front, and the loop checks them for
                    ' the next header.
                    If RxBufferLen - 8 >= PacketLen Then
                        OnReceive(New ZPacket(RxBuffer, PacketLen + 8, Me.Address, ZPacket.ProtocolEnum.Serial))
                        If RxBufferLen - 8 > PacketLen Then
                            Array.Copy(RxBuffer, PacketLen + 8, RxBuffer, 0, RxBufferLen - (PacketLen + 8))
                            RxBufferLen -= PacketLen + 8
                        Else
                            RxBufferLen = 0
                        End If
                    Else
                        Exit While
                    End If
                End If
            End While
        Catch ex As Exception
            ' Any failure during reception is reported, logged and followed by a disconnect.
            OnUnexpectedError(New UnexpectedErrorEventArgs(ex, "ZTermSerial.DataReceived", True))
            AddLog(LogType.ERR, "ZTermSerial.DataReceived: " & ExceptionToString(ex))
            Disconnect(True)
        End Try
    End Sub

End Class
