' Models one terminal protocol packet: an 8-byte header of command, checksum, session ID and reply
' ID, each a 16-bit word in BitConverter's native byte order, followed by optional data. The first
' constructor builds a packet to send, and GetRawBuf turns it into bytes, filling in the checksum
' last. The other constructors parse received bytes back into the same fields. For TCP and Serial,
' an extra 8-byte framing prefix kept in PacketHeader comes before the header; UDP has none.
' Incoming real-time events are recognised from the command and reply ID, and the event kind is
' carried in the session ID field.
Imports System.Text

Public Class ZPacket

    ''' <summary>
    ''' Command codes travel in the first header word. CMD_ATTLOG_RRQ has the same value as
    ''' ReadAttendanceLog, so both names are one enum value, and Enum.ToString may print either
    ''' name.
    ''' </summary>
    Public Enum CommandEnum As UInt16
        NoCommand = 0
        Connect = &H3E8
        Disconnect = &H3E9
        EnableDevice = &H3EA
        DisableDevice = &H3EB
        Restart = &H3EC
        PowerOff = &H3ED
        Sleep = &H3EE
        [Resume] = &H3EF
        CaptureFinger = &H3F1
        TestFingerTemplate = &H3F3
        CaptureFingerImage = &H3F4
        RefreshData = &H3F5
        RefreshOption = &H3F6
        PlayVoice = &H3F9
        MCUCommand = &H3FC
        Suspend = &H3FE
        GetFirmwareVer = &H44C
        ChangeSpeed = &H44D
        Auth = &H44E
        PrepareData = &H5DC
        Data = &H5DD
        FreeData = &H5DE
        QueryData = &H5DF
        ReadData = &H5E0
        UpdateFile = &H6A4
        UpdateFileByID = &H6A5
        WriteCustAttState = &H6A7
        WriteCustVoice = &H6A8
        UseCustAttState = &H6A9
        UseCustVoice = &H6AA
        DelCustAttState = &H6AB
        DelCustVoice = &H6AC
        ReadDB = &H7
        WriteDB = &H8
        ReadUsers = &H9
        WriteUsers = &HA
        ReadOption = &HB
        WriteOption = &HC
        ReadAttendanceLog = &HD
        CMD_ATTLOG_RRQ = ReadAttendanceLog
        ClearData = &HE
        ClearAttendanceLog = &HF
        DeleteUser = &H12
        DeleteFingerTemplate = &H13
        ClearAdmin = &H14
        ReadUserGroup = &H15
        WriteUserGroup = &H16
        ReadUserTimezone = &H17
        WriteUserTimezone = &H18
        ReadGroupTimezone = &H19
        WriteGroupTimezone = &H1A
        ReadTimezone = &H1B
        WriteTimezone = &H1C
        ReadUnlockCombination = &H1D
        WriteUnlockCombination = &H1E
        Unlock = &H1F
        ClearAccess = &H20
        ClearAttendanceRecords = &H21
        ReadAttendanceRecord = &H22
        ReadFreeSpaces = &H32
        EnableClock = &H39
        StartVerify = &H3C
        StartEnroll = &H3D
        CancelCapture = &H3E
        ReadState = &H40
        WriteLCD = &H42
        ClearLCD = &H43
        GetPinLength = &H45
        SMSWrite = &H46
        SMSRead = &H47
        SMSDelete = &H48
        SMSUserWrite = &H49
        SMSUserDelete = &H4A
        ReadDoorState = &H4B
        WriteMifare = &H4C
        ReadMifare = &H4D
        ClearMifare = &H4E
        WriteExtendedUserInfo = &H4F
        ReadExtendedUserInfo = &H50
        DeleteExtendedUserInfo = &H51
        WriteWorkcode = &H52
        ReadWorkcode = &H53
        DeleteWorkcode = &H54
        WriteShortKey = &H55
        ReadShortKey = &H56
        WriteExtendedFingerprint = &H57
        ReadExtendedFingerprint = &H58
        UpdateFirmware = &H6E
        ReadNew = &H78
        UpdateReadAll = &H79
        GetTime = &HC9
        SetTime = &HCA
        RegEvent = &H1F4
        MultipleOptionsRequest = &H1F5
        DeleteOldAttLogFromDate = &H2716
        ReadNewAttendanceLog = &H2717
        FreeDataAfterNewAttLog = &H2718

        Reply_OK = &H7D0
        Reply_Error = &H7D1
        Reply_Data = &H7D2
        Reply_Retry = &H7D3
        Reply_Repeat = &H7D4
        Reply_Unauthorized = &H7D5
        Reply_NoData = &H137F
        Reply_AttLogNoData = &H137D
        Reply_Unknown = &HFFFF
        Reply_CommandError = &HFFFD
        Reply_InitError = &HFFFC
        Reply_DataError = &HFFFB
    End Enum

    ''' <summary>
    ''' Serial borrows the Icmp value only to get a member distinct from TCP and UDP. Wherever the
    ''' framing prefix is read or written, Serial is handled like TCP, but with its own prefix
    ''' bytes.
    ''' </summary>
    Public Enum ProtocolEnum
        ''' <summary>
        ''' Transmission Control Protocol
        ''' </summary>
        TCP = Net.Sockets.ProtocolType.Tcp
        ''' <summary>
        ''' User Datagram Protocol
        ''' </summary>
        UDP = Net.Sockets.ProtocolType.Udp
        ''' <summary>
        ''' Seriale RS232
        ''' </summary>
        ''' <remarks>Di fatto questo non è un Protocol Type, ma io ne ho bisogno.</remarks>
        Serial = Net.Sockets.ProtocolType.Icmp
    End Enum

    ''' <summary>
    ''' Each value is a separate bit. RTEventType casts the session ID to this type without checking
    ''' it, so a value that matches no member, or a combination of bits, comes back as a bare
    ''' number.
    ''' </summary>
    Public Enum RealTimeEventEnum As UInt16
        Attendance = &H1
        FingerPress = &H2
        EnrollUser = &H4
        EnrollFinger = &H8
        KeyPress = &H10
        Unlock = &H20
        VerifyUser = &H80
        CaptureFingerprint = &H100
        Alarm = &H200
        RFIDRead = &H400
    End Enum

    ''' <summary>
    ''' Checksum holds the value read from a received buffer, or the one GetRawBuf computed most
    ''' recently. It is never checked against the contents when a packet is parsed.
    ''' </summary>
    Public Command As CommandEnum
    Public Checksum As UInt16
    Public SessionID As UInt16
    Public ReplyID As UInt16
    ''' <summary>
    ''' Holds whatever the caller passes as the peer. RemoteAddressString formats an IPEndPoint or
    ''' an Integer specially and falls back to ToString for anything else.
    ''' </summary>
    Public RemoteAddress As Object

    Public Protocol As ProtocolEnum = ProtocolEnum.UDP
    ''' <summary>
    ''' Eight bytes, indices 0 to 7. It is filled from the received buffer for TCP and Serial, and
    ''' each GetRawBuf call rewrites it for those protocols.
    ''' </summary>
    Public PacketHeader(7) As Byte
    ''' <summary>
    ''' Data stays Nothing when no payload was given or received, and GetRawBuf then writes only the
    ''' header.
    ''' </summary>
    Public Data() As Byte

    ''' <summary>
    ''' The checksum stays zero here, because GetRawBuf computes it from the final bytes.
    ''' </summary>
    Public Sub New(ByVal Command As CommandEnum, ByVal SessionID As UInt16,
                   ByVal ReplyID As UInt16,
                   Optional ByVal Data() As Byte = Nothing, Optional  _
                   ByVal RemoteAddress As Object = Nothing, Optional  _
                   ByVal Protocol As ProtocolEnum = ProtocolEnum.UDP)

        Me.Protocol = Protocol
        Me.Command = Command
        Me.SessionID = SessionID
        Me.ReplyID = ReplyID

        ' The payload is copied, so later changes to the caller's array do not alter this packet.
        If Data IsNot Nothing Then
            ReDim Me.Data(Data.Length - 1)
            Array.Copy(Data, Me.Data, Data.Length)
        End If

        Me.RemoteAddress = RemoteAddress
    End Sub

    ''' <summary>
    ''' Treats the whole array as the packet, so any trailing padding ends up in Data.
    ''' </summary>
    Public Sub New(ByVal Buf() As Byte, ByVal RemoteAddress As Object, ByVal Protocol As ProtocolEnum)
        'Uso Buf.Length anziché Buf.Length - 1 perchè lo uso per il dimensionamento Data()
        Me.New(Buf, Buf.Length, RemoteAddress, Protocol)
    End Sub


    ''' <param name="BufLen">[DEBUG] Rimuovere il padding del buffer</param>
    Public Sub New(ByVal Buf() As Byte, ByVal BufLen As Integer, ByVal RemoteAddress As Object, ByVal Protocol As ProtocolEnum)
        Dim BufferOffset As Integer = 0 'Serve per poter gestire anche il protocollo TCP, con il suo Header aggiuntivo

        Me.Protocol = Protocol
        ' For TCP and Serial, the first 8 bytes are the framing prefix and are kept verbatim; the
        ' header then starts at offset 8, otherwise at 0. The prefix's own length field is not
        ' used to size the packet.
        Select Case Protocol
            Case ProtocolEnum.TCP, ProtocolEnum.Serial
                'Copio l'header dati richiesto dal TCP/IP dentro PacketHeader
                Array.Copy(Buf, Me.PacketHeader, PacketHeader.Length)
                BufferOffset += PacketHeader.Length
        End Select

        'BufferOffset è offset per i dati che iniziano sempre subito dopo header TCP/IP, se esiste
        Command = BitConverter.ToUInt16(Buf, BufferOffset)
        ' The header words sit at offsets 0, 2, 4 and 6 from BufferOffset. A buffer shorter than
        ' BufferOffset + 8 makes these reads throw.
        Checksum = BitConverter.ToUInt16(Buf, BufferOffset + 2)
        SessionID = BitConverter.ToUInt16(Buf, BufferOffset + 4)
        ReplyID = BitConverter.ToUInt16(Buf, BufferOffset + 6)

        ' Only the bytes after the 8-byte header, up to BufLen, become Data. For TCP with BufLen
        ' 20, the offset is 8 and Data gets 20 - 8 - 8 = 4 bytes starting at index 16. With
        ' nothing left over, Data stays Nothing.
        If BufLen > BufferOffset + 8 Then 'Se ci sono dati..
            ReDim Data(BufLen - 8 - BufferOffset - 1) 'Dimensiono il Buffer Dati
            Array.Copy(Buf, BufferOffset + 8, Data, 0, BufLen - 8 - BufferOffset)
        End If

        Me.RemoteAddress = RemoteAddress
    End Sub

    Protected Function CalcChecksum2(ByVal Buf() As Byte, ByVal Offset As Integer, ByVal Length As Integer) As UInt16
        Dim Word As UInt32
        Dim I As Integer = 0

        If Length Mod 2 <> 0 Then Length = Length

        While Length > 1
            Word += BitConverter.ToUInt16(Buf, Offset + I)
            I += 2

            If (Word And &HFFFFFFFFUI) <> 0 Then
                Word = CUInt((Word And &HFFFF) + (Word >> 16))
            End If

            Length -= 2
        End While

        If Length Then
            Word += BitConverter.ToUInt16(Buf, Offset + I)
        End If

        While (Word >> 16) <> 0
            Word = CUInt((Word And &HFFFF) + (Word >> 16))
        End While

    End Function

    ''' <summary>
    ''' Converted from original C code of ZK protocol serial
    ''' </summary>
    Protected Function CalcChecksum(ByVal Buf() As Byte, ByVal Offset As Integer, ByVal Length As Integer) As UInt16
        ' Computes a ones' complement checksum: it adds the range as 16-bit native-order words,
        ' folds each carry past bit 16 back into the low bits, and returns the inverted sum. For
        ' example, 0xFFFF plus 0x0002 gives 0x10001, which folds to 0x0002, so the result is
        ' 0xFFFD.
        Dim i As Integer
        Dim CheckSum As Int64 = 0
        Dim BufUnit As UInt16
        Dim Tmp(1) As Byte

        Dim Until As Integer
        ' The bound comes from the parity of the whole buffer, not of Length. With Step 2, the
        ' loop's last index is the largest even value not above Until.
        If Buf.Length Mod 2 = 0 Then
            Until = Length - 2
        Else
            Until = Length - 3
        End If

        'note: there sometimes one byte left   
        For i = 0 To Until Step 2
            BufUnit = BitConverter.ToUInt16(Buf, Offset + i)
            CheckSum += BufUnit
            ' End-around carry: each overflow past 65535 is replaced by adding 1 to the low 16
            ' bits, so 65537 becomes 2.
            While CheckSum > 65535
                CheckSum -= 65536
                CheckSum += 1
            End While
            CheckSum = CheckSum And 65535
        Next

        ' An odd final byte becomes the low byte of a word whose high byte is zero.
        If Length Mod 2 <> 0 Then
            Tmp(0) = Buf(Offset + Length - 1)
            Tmp(1) = 0
            BufUnit = BitConverter.ToUInt16(Tmp, 0)
            CheckSum += BufUnit
            While CheckSum > 65535
                CheckSum -= 65536
                CheckSum += 1
            End While
        End If

        ' Takes the first two bytes of the Int64's byte form, which are its low 16 bits on a
        ' little-endian machine, and then inverts them.
        BufUnit = BitConverter.ToUInt16(BitConverter.GetBytes(CheckSum), 0)
        BufUnit = CUShort(BufUnit Xor 65535)

        Return BufUnit
    End Function

    ''' <summary>
    ''' Returns D's bytes in the reverse of BitConverter's native order; for example, &amp;H1234
    ''' gives 12 34 on a little-endian machine.
    ''' </summary>
    Protected Function RevGetBytes(ByVal D As UInt16) As Byte()
        'Utilizzato solo per Gesture Register Position Number, chk
        Dim Tmp() As Byte = BitConverter.GetBytes(D)
        Array.Reverse(Tmp)
        Return Tmp
    End Function

    ''' <summary>
    ''' Reads two bytes at Index in the reverse of native order. Buf needs at least Index + 2 bytes,
    ''' or Array.Copy throws.
    ''' </summary>
    Protected Function RevGetUInt16(ByRef Buf() As Byte, ByVal Index As Integer) As UInt16
        'Utilizzato solo per Gesture Register Position Number
        Dim Tmp(1) As Byte
        Array.Copy(Buf, Index, Tmp, 0, 2)
        Array.Reverse(Tmp)
        Return BitConverter.ToUInt16(Tmp, 0)
    End Function

    Public Function GetRawBuf() As Byte()
        ' The length is 8 header bytes plus the payload, plus 8 more for TCP or Serial, where
        ' DataOffset moves the header past the prefix.
        Dim Len As Integer = 8
        Dim DataOffset As Integer = 0
        If Data IsNot Nothing Then
            Len += Data.Length
        End If

        Select Case Protocol
            Case ProtocolEnum.TCP, ProtocolEnum.Serial
                Len += PacketHeader.Length
                DataOffset = PacketHeader.Length
        End Select

        Dim Tmp() As Byte
        ReDim Tmp(Len - 1)

        If Protocol = ProtocolEnum.TCP Then
            ' The TCP prefix is four fixed bytes followed by a 4-byte count of everything after
            ' the prefix. With 4 data bytes, Len is 20 and the count is 12.
            PacketHeader(0) = &H50
            PacketHeader(1) = &H50
            PacketHeader(2) = &H82
            PacketHeader(3) = &H7D
            Array.Copy(BitConverter.GetBytes(Len - PacketHeader.Length), 0, PacketHeader, 4, 4)
            Array.Copy(PacketHeader, Tmp, PacketHeader.Length)
        ElseIf Protocol = ProtocolEnum.Serial Then
            ' The Serial prefix is four fixed bytes, then a 2-byte count of what follows, then
            ' &H807D minus that count. For a count of 12, the last word is &H8071.
            PacketHeader(0) = &H1
            PacketHeader(1) = &H1
            PacketHeader(2) = &H81
            PacketHeader(3) = &H7E
            Array.Copy(BitConverter.GetBytes(CShort(Len - PacketHeader.Length)), 0, PacketHeader, 4, 2)
            Array.Copy(BitConverter.GetBytes(CUShort(&H807D - (Len - PacketHeader.Length))), 0, PacketHeader, 6, 2)
            Array.Copy(PacketHeader, Tmp, PacketHeader.Length)
        End If

        ' Offset 2 is skipped: the fresh array holds zero there, so the checksum is computed with
        ' its own field as zero and is written only afterwards.
        Array.Copy(BitConverter.GetBytes(Command), 0, Tmp, DataOffset + 0, 2)
        Array.Copy(BitConverter.GetBytes(SessionID), 0, Tmp, DataOffset + 4, 2)
        Array.Copy(BitConverter.GetBytes(ReplyID), 0, Tmp, DataOffset + 6, 2)

        If Data IsNot Nothing AndAlso Data.Length > 0 Then
            Array.Copy(Data, 0, Tmp, DataOffset + 8, Data.Length)
        End If

        ' Covers only the header and data, never the framing prefix, and also keeps the result in
        ' the Checksum field.
        Checksum = CalcChecksum(Tmp, DataOffset, Len - DataOffset)

        Array.Copy(BitConverter.GetBytes(Checksum), 0, Tmp, DataOffset + 2, 2)

        Return Tmp
    End Function

    Public ReadOnly Property IsRTEvent As Boolean
        Get
            ' A packet counts as a real-time event when its command is RegEvent and its reply ID
            ' is 0.
            Return (Command = CommandEnum.RegEvent And ReplyID = 0)
        End Get
    End Property


    ''' <summary>
    ''' Questo campo è valido solo se la proprietà IsRTEvent è = True.<br/>
    ''' </summary>
    ''' <returns>Tipo di evento real time del pacchetto (per eventi RT_))</returns>
    ''' <exception cref="ArgumentOutOfRangeException">Accadrà una eccezione ogni qualvolta la proprietà IsRTEvent è = False.</exception>
    Public ReadOnly Property RTEventType As RealTimeEventEnum
        Get
            If IsRTEvent Then
                ' The event kind is read from the session ID field.
                Return CType(Me.SessionID, RealTimeEventEnum)
            Else
                Throw New ArgumentOutOfRangeException("Command", "RTEventType can be accessed only for terminal events packets retrievable through RTxxxxx events")
            End If
        End Get
    End Property

    Public ReadOnly Property RemoteAddressString As String
        Get
            ' Returns an empty string when no address is set, ip:port for an IPEndPoint, and the
            ' ToString form for anything else.
            If RemoteAddress Is Nothing Then Return ""
            If TypeOf RemoteAddress Is System.Net.IPEndPoint Then
                Dim ep As Net.IPEndPoint = CType(RemoteAddress, System.Net.IPEndPoint)
                Return String.Format("{0}:{1}", ep.Address.ToString, ep.Port)
            ElseIf TypeOf RemoteAddress Is Integer Then
                Return CInt(RemoteAddress).ToString
            Else
                Return RemoteAddress.ToString
            End If
        End Get
    End Property

    Public Overrides Function ToString() As String
        Dim Tmp As New StringBuilder

        ' Argument {3} is used twice, printing the command code both as four hex digits and as
        ' grouped decimal. The prefix bytes are shown only for TCP and Serial.
        Tmp.Append(String.Format("{0}{1} [{2}] CMD: 0x{3:X4} ({3:#,0}d)",
                                 Me.Protocol.ToString,
                                 If(Me.Protocol = ProtocolEnum.TCP OrElse Me.Protocol = ProtocolEnum.Serial, " (" & Binary.GetHexStr(Me.PacketHeader, " ") & ")", ""),
                                 Me.Command.ToString,
                                 CUShort(Me.Command)))

        Tmp.Append(", ")
        Tmp.Append(String.Format("CHK: 0x{0:X4}", Me.Checksum))
        Tmp.Append(", ")
        ' Event packets show the event kind instead of the session and reply IDs. RTEventType is
        ' read only in that branch, since it throws otherwise.
        If Not IsRTEvent Then
            Tmp.Append(String.Format("SESID: 0x{0:X4}", Me.SessionID))
            Tmp.Append(", ")
            Tmp.Append(String.Format("REPID: 0x{0:X4}", Me.ReplyID))
        Else
            Tmp.Append(String.Format("EVTID: 0x{1:X4} {0}", Me.RTEventType.ToString, Me.SessionID))
        End If
        If Me.RemoteAddress IsNot Nothing Then
            Tmp.Append(", ")
            Tmp.Append(String.Format("REM ADDR: {0}", Me.RemoteAddressString))
        End If

        If Data IsNot Nothing Then
            Tmp.Append(vbCrLf)
            Tmp.Append("DATA HEX: ")
            Tmp.Append(Binary.GetHexStr(Data))
            Tmp.Append(vbCrLf)
            Tmp.Append("DATA ASCII: ")
            ' The payload is decoded with Encoding.Default, whose code page depends on the
            ' platform, before SHA.StringClean receives it.
            Tmp.Append(SHA.StringClean(Encoding.Default.GetString(Data)))
        End If

        Return Tmp.ToString
    End Function

End Class
