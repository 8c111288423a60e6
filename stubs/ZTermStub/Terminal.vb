' ZTermStub: stand-in for an attendance terminal (a device that can't be had here).
' The device side: its own state (options, users, fingerprint templates, attendance log, work codes,
' clock), seeded from the data file and kept in memory, and the answer to each command.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text

Public Class User
    Public Index As UShort
    Public Code As String = ""
    Public Name As String = ""
    Public Password As String = ""
    Public Card As UInteger
    Public Privilege As Byte            ' 0 User, 1 Enroller, 2 SuperUser, 3 Supervisor
    Public Enabled As Boolean = True
    Public Group As Byte = 1
End Class

Public Class Punch
    Public Code As String
    Public Time As Date
    Public Verify As Byte               ' 1 fingerprint, 3 keyboard, 4 RFID...
    Public State As Byte                ' in/out state
    Public WorkCode As UInteger
End Class

Public Class Terminal
    ' Command and reply codes, as in 002's ZPacket.CommandEnum
    Private Enum Cmd As UShort
        ReadDB = &H7 : WriteDB = &H8 : ReadUsers = &H9 : WriteUsers = &HA : ReadOption = &HB : WriteOption = &HC
        ReadAttendanceLog = &HD : ClearData = &HE : ClearAttendanceLog = &HF : DeleteUser = &H12 : DeleteFingerTemplate = &H13
        ClearAdmin = &H14 : Unlock = &H1F : ClearAttendanceRecords = &H21 : ReadFreeSpaces = &H32 : EnableClock = &H39
        WriteWorkcode = &H52 : ReadWorkcode = &H53 : DeleteWorkcode = &H54 : WriteExtendedFingerprint = &H57 : FingerCommit = &H77
        GetTime = &HC9 : SetTime = &HCA : RegEvent = &H1F4
        Connect = &H3E8 : Disconnect = &H3E9 : EnableDevice = &H3EA : DisableDevice = &H3EB : Restart = &H3EC : PowerOff = &H3ED
        TestFingerTemplate = &H3F3 : RefreshData = &H3F5 : RefreshOption = &H3F6 : PlayVoice = &H3F9 : GetFirmwareVer = &H44C : Auth = &H44E
        PrepareData = &H5DC : Data = &H5DD : FreeData = &H5DE : QueryData = &H5DF : ReadData = &H5E0
        Reply_OK = &H7D0 : Reply_Error = &H7D1 : Reply_Unauthorized = &H7D5 : Reply_AttLogNoData = &H137D : Reply_NoData = &H137F
    End Enum

    ' Data blocks, as 002's ClearDataEnum and ReadDB block codes
    Private Const BlockPunches As Byte = 1, BlockFingers As Byte = 2, BlockUsers As Byte = 5, BlockWorkCodes As Byte = 17

    Private ReadOnly Options As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly Device As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly Users As New List(Of User)
    Private ReadOnly Fingers As New SortedDictionary(Of Integer, Byte())     ' key UserIndex * 16 + Finger
    Private ReadOnly Punches As New List(Of Punch)
    Private ReadOnly WorkCodes As New SortedDictionary(Of Integer, String)
    Private ReadOnly Sessions As New List(Of Session)
    Private ReadOnly Rnd As New Random()
    Private ReadOnly Fragment As Integer
    Private ClockOffset As TimeSpan
    Private NetChanged As Boolean
    Public MovePending As Boolean

    Public Sub New(DataFile As String, Fragment As Integer)
        Me.Fragment = Fragment
        For Each KV As String In {"IPAddress=127.0.0.1", "NetMask=255.0.0.0", "GATEIPAddress=127.0.0.1", "UDPPort=4370", "TCPPort=4370",
                                 "DHCP=0", "COMKey=0", "DeviceID=1", "~SerialNumber=ZSTUB000001", "~Platform=ZMM220_TFT", "~ZKFPVersion=10"}
            SetOption(KV.Split("="c)(0), KV.Split("="c)(1))
        Next
        Device("Firmware") = "Ver 6.60 Apr 28 2017"
        Device("MaxUsers") = "3000" : Device("MaxFingerprints") = "3000" : Device("MaxPunches") = "100000"
        If DataFile IsNot Nothing Then Load(DataFile)
    End Sub

#Region " Data file "
    ''' <summary>INI-like: [Device]/[Options] Key=Value; [Users]/[Fingerprints]/[Punches]/[WorkCodes] fields split by |.</summary>
    Private Sub Load(DataFile As String)
        Dim Section As String = ""
        For Each Raw As String In File.ReadAllLines(DataFile)
            Dim Line As String = Raw.Trim()
            If Line = "" OrElse Line.StartsWith(";") OrElse Line.StartsWith("#") Then Continue For
            If Line.StartsWith("[") Then Section = Line.Trim("["c, "]"c).ToLowerInvariant() : Continue For
            Dim F As String() = Line.Split("|"c)
            Dim Eq As Integer = Line.IndexOf("="c)
            Select Case Section
                Case "device"
                    If Eq > 0 Then Device(Line.Substring(0, Eq).Trim()) = Line.Substring(Eq + 1).Trim()
                Case "options"
                    If Eq > 0 Then SetOption(Line.Substring(0, Eq).Trim(), Line.Substring(Eq + 1).Trim())
                Case "users"
                    Users.Add(New User With {.Index = CUShort(F(0)), .Code = F(1), .Name = F(2), .Password = F(3), .Card = CUInt("0" & F(4)),
                                            .Privilege = CByte(F(5)), .Enabled = F.Length < 7 OrElse F(6).Trim() <> "0"})
                Case "fingerprints"
                    Fingers(CInt(F(0)) * 16 + CInt(F(1))) = Enumerable.Range(0, F(2).Trim().Length \ 2).Select(Function(I) Convert.ToByte(F(2).Trim().Substring(I * 2, 2), 16)).ToArray()
                Case "punches"
                    Punches.Add(New Punch With {.Code = F(0), .Time = Date.ParseExact(F(1), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture),
                                                .Verify = CByte(F(2)), .State = CByte(F(3)), .WorkCode = CUInt(If(F.Length > 4, F(4), "0"))})
                Case "workcodes"
                    WorkCodes(CInt(F(0))) = F(1)
            End Select
        Next
        If Device.ContainsKey("Clock") Then ClockOffset = Date.ParseExact(Device("Clock"), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) - Date.Now
    End Sub

    Public Function GetOption(Key As String, Optional DefaultValue As String = "") As String
        Dim V As String = Nothing
        Return If(Options.TryGetValue(Key, V), V, DefaultValue)
    End Function

    Public Sub SetOption(Key As String, Value As String)
        Options(Key) = Value
    End Sub
#End Region

#Region " Protocol "
    ''' <summary>Answers one packet from the PC; replies go out in list order.</summary>
    Public Function Handle(S As Session, P As Pkt) As List(Of Pkt)
        Dim C As Cmd = CType(P.Command, Cmd), D As Byte() = P.Data
        Dim Out As New List(Of Pkt)
        Dim R As Cmd = Cmd.Reply_OK, Body As Byte() = Nothing

        ' The PC's acknowledgement of a real-time event needs no answer
        If P.Command >= Cmd.Reply_OK AndAlso P.Command <= Cmd.Reply_Unauthorized Then Return Out

        If C = Cmd.Connect Then
            Sessions.Remove(S)
            S.ID = CUShort(Rnd.Next(1, 65535))
            S.Authenticated = (Pin() = 0)
            S.Live = True
            S.Blob = Nothing : S.Upload = Nothing : S.EventMask = 0
            Sessions.Add(S)
            Out.Add(New Pkt(If(S.Authenticated, Cmd.Reply_OK, Cmd.Reply_Unauthorized), S.ID, P.ReplyID))
            Return Out
        End If
        If Not S.Live AndAlso C = Cmd.ReadOption AndAlso {"~SerialNumber", "~DeviceName", "MAC"}.Contains(Str0(D, 0, D.Length).Trim(), StringComparer.OrdinalIgnoreCase) Then
            ' Discovery (002's DiscovererThread): ReadOption "~SerialNumber", SessionID 0, ReplyID 0, outside any session
            Body = CStr0(Str0(D, 0, D.Length).Trim() & "=" & GetOption(Str0(D, 0, D.Length).Trim()))
        ElseIf Not S.Live OrElse P.SessionID <> S.ID Then
            R = Cmd.Reply_Unauthorized
        ElseIf C = Cmd.Auth Then
            S.Authenticated = D.Length >= 4 AndAlso CheckKey(S.ID, Pin(), D)
            If Not S.Authenticated Then R = Cmd.Reply_Unauthorized
        ElseIf Not S.Authenticated AndAlso C <> Cmd.Disconnect Then
            R = Cmd.Reply_Unauthorized
        Else
            Select Case C
                Case Cmd.Disconnect
                    Forget(S)
                    If NetChanged Then NetChanged = False : MovePending = True
                Case Cmd.Restart, Cmd.PowerOff
                    If NetChanged Then NetChanged = False : MovePending = True
                Case Cmd.EnableDevice, Cmd.DisableDevice, Cmd.RefreshData, Cmd.RefreshOption, Cmd.PlayVoice, Cmd.EnableClock, Cmd.Unlock, Cmd.FingerCommit
                    ' plain acknowledgement
                Case Cmd.RegEvent
                    S.EventMask = If(D.Length >= 4, BitConverter.ToUInt32(D, 0), 0UI)
                Case Cmd.GetFirmwareVer
                    Body = CStr0(Device("Firmware"))
                Case Cmd.ReadOption
                    Dim Key As String = Str0(D, 0, D.Length).Trim()
                    Body = CStr0(Key & "=" & GetOption(Key))
                Case Cmd.WriteOption
                    Dim KV As String = Str0(D, 0, D.Length), Eq As Integer = KV.IndexOf("="c)
                    R = If(Eq <= 0 OrElse ReadOnlyOption(KV.Substring(0, Eq)), Cmd.Reply_Error, WriteOption(KV.Substring(0, Eq).Trim(), KV.Substring(Eq + 1)))
                Case Cmd.GetTime
                    Body = BitConverter.GetBytes(EncodeTime(Clock()))
                Case Cmd.SetTime
                    If D.Length < 4 Then R = Cmd.Reply_Error Else ClockOffset = DecodeTime(BitConverter.ToUInt32(D, 0)) - Date.Now
                Case Cmd.ReadFreeSpaces
                    Body = MemoryStatus()
                Case Cmd.QueryData
                    Return Query(S, P)
                Case Cmd.ReadData
                    Return SendChunks(S, P)
                Case Cmd.FreeData
                    S.Blob = Nothing : S.Upload = Nothing
                Case Cmd.PrepareData
                    If D.Length < 4 Then R = Cmd.Reply_Error Else S.Upload = New MemoryStream()
                Case Cmd.Data
                    If S.Upload Is Nothing Then R = Cmd.Reply_Error Else S.Upload.Write(D, 0, D.Length)
                Case Cmd.WriteDB
                    R = WriteUser(D)
                Case Cmd.DeleteUser
                    R = Ok(D.Length >= 2 AndAlso DeleteUser(BitConverter.ToUInt16(D, 0)))
                Case Cmd.ClearAdmin
                    Users.ForEach(Sub(U) U.Privilege = 0)
                Case Cmd.ClearData
                    R = Ok(Clear(If(D.Length > 0, D(0), CByte(0))))
                Case Cmd.ClearAttendanceLog, Cmd.ClearAttendanceRecords
                    Punches.Clear()
                Case Cmd.WriteUsers                 ' template, algorithm 9: u16 user, u8 finger, u16 len, template
                    R = If(D.Length >= 5, WriteFinger(BitConverter.ToUInt16(D, 0), D(2), D.Skip(5).Take(BitConverter.ToUInt16(D, 3)).ToArray()), Cmd.Reply_Error)
                Case Cmd.WriteExtendedFingerprint   ' algorithm 10: u16 user, u8 finger, u8 1, u16 len; template from PrepareData/Data
                    If D.Length < 6 OrElse S.Upload Is Nothing OrElse S.Upload.Length < BitConverter.ToUInt16(D, 4) Then
                        R = Cmd.Reply_Error
                    Else
                        R = WriteFinger(BitConverter.ToUInt16(D, 0), D(2), S.Upload.ToArray().Take(BitConverter.ToUInt16(D, 4)).ToArray())
                    End If
                Case Cmd.ReadUsers                  ' one template: u16 user, u8 finger
                    If D.Length < 3 OrElse Not Fingers.TryGetValue(BitConverter.ToUInt16(D, 0) * 16 + D(2), Body) Then R = Cmd.Reply_Error
                Case Cmd.DeleteFingerTemplate
                    R = Ok(D.Length >= 3 AndAlso Fingers.Remove(BitConverter.ToUInt16(D, 0) * 16 + D(2)))
                Case Cmd.TestFingerTemplate
                    Body = BitConverter.GetBytes(CUShort(Math.Min(D.Length, 65535)))
                Case Cmd.WriteWorkcode              ' 36 bytes: 00 00, code Cstr[9], description Cstr[25]
                    Dim Code As Integer
                    If D.Length < 36 OrElse Not Integer.TryParse(Str0(D, 2, 9), Code) Then R = Cmd.Reply_Error Else WorkCodes(Code) = Str0(D, 11, 25)
                Case Cmd.DeleteWorkcode             ' code Cstr[9]
                    Dim Code As Integer
                    R = Ok(Integer.TryParse(Str0(D, 0, D.Length), Code) AndAlso WorkCodes.Remove(Code))
                Case Cmd.ReadWorkcode               ' one (code Cstr[9]) or, with no data, all 36-byte records
                    Dim Code As Integer
                    If D.Length = 0 Then
                        Body = Table(BlockWorkCodes)
                    ElseIf Integer.TryParse(Str0(D, 0, D.Length), Code) AndAlso WorkCodes.ContainsKey(Code) Then
                        Body = WorkCodeRecord(Code)
                    Else
                        R = Cmd.Reply_Error
                    End If
                Case Else
                    R = Cmd.Reply_Error
                    Program.Log(S.Remote, String.Format("command 0x{0:X4} not supported", P.Command))
            End Select
        End If
        Out.Add(New Pkt(R, S.ID, P.ReplyID, Body))
        Return Out
    End Function

    Private Shared Function Ok(Done As Boolean) As Cmd
        Return If(Done, Cmd.Reply_OK, Cmd.Reply_Error)
    End Function

    Public Sub Forget(S As Session)
        Sessions.Remove(S)
        S.Live = False
    End Sub

    Private Function Pin() As Integer
        Return CInt(Val(GetOption("COMKey", "0")))
    End Function

    ''' <summary>ZTerm.MakeKey in reverse: byte 2 is the random byte R; bytes 0, 1 and 3 are the key XOR R.</summary>
    Private Shared Function CheckKey(SessionID As UShort, Pin As Integer, Key As Byte()) As Boolean
        Dim K As UInteger = 0
        ' Binary.InvertBits: the 32 bits of the PIN in reverse order
        For I As Integer = 0 To 31
            If ((Pin >> I) And 1) <> 0 Then K = K Or (1UI << (31 - I))
        Next
        Dim B As Byte() = BitConverter.GetBytes(CUInt((CULng(K) + SessionID) And &HFFFFFFFFUL))
        B(0) = B(0) Xor CByte(90) : B(1) = B(1) Xor CByte(75) : B(2) = B(2) Xor CByte(83) : B(3) = B(3) Xor CByte(79)
        Dim E As Byte() = {B(2), B(3), B(0), B(1)}
        Dim Rb As Byte = Key(2)
        Return Key(0) = (E(0) Xor Rb) AndAlso Key(1) = (E(1) Xor Rb) AndAlso Key(3) = (E(3) Xor Rb)
    End Function

    ''' <summary>QueryData [0][u16 command][block...]: the whole table as one Data packet, or an OK announcing a chunked read.</summary>
    Private Function Query(S As Session, P As Pkt) As List(Of Pkt)
        Dim D As Byte() = P.Data, Block As Byte = If(D.Length > 3, D(3), CByte(0))
        Dim Command As UShort = If(D.Length >= 3, BitConverter.ToUInt16(D, 1), 0US)
        If Command = Cmd.ReadAttendanceLog Then
            Block = BlockPunches
        ElseIf Block <> BlockPunches AndAlso Block <> BlockFingers AndAlso Block <> BlockUsers AndAlso Block <> BlockWorkCodes Then
            Block = If(Command = Cmd.ReadUsers, BlockUsers, If(Command = Cmd.ReadWorkcode, BlockWorkCodes, CByte(0)))
        End If
        If Block = 0 Then Return New List(Of Pkt) From {New Pkt(Cmd.Reply_Error, S.ID, P.ReplyID)}
        Dim Records As Byte() = Table(Block)
        If Records.Length = 0 Then Return New List(Of Pkt) From {New Pkt(If(Block = BlockPunches, Cmd.Reply_AttLogNoData, Cmd.Reply_NoData), S.ID, P.ReplyID)}

        ' [i32 records length][records]
        S.Blob = BitConverter.GetBytes(Records.Length).Concat(Records).ToArray()
        If S.Blob.Length <= Fragment Then Return New List(Of Pkt) From {New Pkt(Cmd.Data, S.ID, P.ReplyID, S.Blob)}
        ' [u8 unicode][i32 total][i32 fragment][u32 hash, not checked by the PC]
        Dim Head As Byte() = New Byte() {0}.Concat(BitConverter.GetBytes(S.Blob.Length)).Concat(BitConverter.GetBytes(Fragment)).Concat(New Byte(3) {}).ToArray()
        Return New List(Of Pkt) From {New Pkt(Cmd.Reply_OK, S.ID, P.ReplyID, Head)}
    End Function

    ''' <summary>ReadData [i32 offset][i32 size]: PrepareData [total][fragment], Data packets (SessionID = fragment index), OK; all with the request's ReplyID.</summary>
    Private Function SendChunks(S As Session, P As Pkt) As List(Of Pkt)
        Dim Out As New List(Of Pkt)
        If S.Blob Is Nothing OrElse P.Data.Length < 8 Then Out.Add(New Pkt(Cmd.Reply_Error, S.ID, P.ReplyID)) : Return Out
        Dim Offset As Integer = Math.Max(0, BitConverter.ToInt32(P.Data, 0))
        Dim Last As Integer = Math.Min(S.Blob.Length, Offset + BitConverter.ToInt32(P.Data, 4))
        Out.Add(New Pkt(Cmd.PrepareData, S.ID, P.ReplyID, BitConverter.GetBytes(S.Blob.Length).Concat(BitConverter.GetBytes(Fragment)).ToArray()))
        For Pos As Integer = Offset To Last - 1 Step Fragment
            Out.Add(New Pkt(Cmd.Data, CUShort(Pos \ Fragment), P.ReplyID, S.Blob.Skip(Pos).Take(Math.Min(Fragment, Last - Pos)).ToArray()))
        Next
        Out.Add(New Pkt(Cmd.Reply_OK, S.ID, P.ReplyID))
        Return Out
    End Function
#End Region

#Region " Device work "
    ''' <summary>Platform ending in TFT or 10: Long user and log records (as ZTerm.UserFormat/AttendanceLogFormat).</summary>
    Private Function LongFormat() As Boolean
        Dim Platform As String = GetOption("~Platform").Trim().ToUpperInvariant()
        Return Platform.EndsWith("TFT") OrElse Platform.EndsWith("10")
    End Function

    ''' <summary>Concatenated records of one data block.</summary>
    Private Function Table(Block As Byte) As Byte()
        Dim M As New MemoryStream()
        Select Case Block
            Case BlockUsers
                For Each U As User In Users.OrderBy(Function(X) X.Index)
                    M.Write(UserRecord(U), 0, UserRecord(U).Length)
                Next
            Case BlockFingers     ' [u16 item length incl. itself][u16 user][u8 finger][u8 valid][template]
                For Each KV In Fingers
                    M.Write(BitConverter.GetBytes(CUShort(KV.Value.Length + 6)), 0, 2)
                    M.Write(BitConverter.GetBytes(CUShort(KV.Key \ 16)), 0, 2)
                    M.WriteByte(CByte(KV.Key Mod 16)) : M.WriteByte(1)
                    M.Write(KV.Value, 0, KV.Value.Length)
                Next
            Case BlockPunches
                For Each P As Punch In Punches
                    M.Write(PunchRecord(P), 0, PunchRecord(P).Length)
                Next
            Case BlockWorkCodes
                For Each Code As Integer In WorkCodes.Keys
                    M.Write(WorkCodeRecord(Code), 0, 36)
                Next
        End Select
        Return M.ToArray()
    End Function

    ''' <summary>Small 28 bytes / Long 72 bytes; privilege byte = Privilege * 2 + 1 when disabled.</summary>
    Private Function UserRecord(U As User) As Byte()
        Dim B(If(LongFormat(), 71, 27)) As Byte
        Array.Copy(BitConverter.GetBytes(U.Index), 0, B, 0, 2)
        B(2) = CByte(U.Privilege * 2 + If(U.Enabled, 0, 1))
        If B.Length = 72 Then
            Put(B, 3, 8, U.Password) : Put(B, 11, 24, U.Name) : Array.Copy(BitConverter.GetBytes(U.Card), 0, B, 35, 4)
            Put(B, 40, 7, CStr(U.Group)) : Put(B, 48, 24, U.Code)
        Else
            Put(B, 3, 5, U.Password) : Put(B, 8, 8, U.Name) : Array.Copy(BitConverter.GetBytes(U.Card), 0, B, 16, 4)
            B(21) = U.Group : Array.Copy(BitConverter.GetBytes(CUInt(Val(U.Code))), 0, B, 24, 4)
        End If
        Return B
    End Function

    ''' <summary>WriteDB: a 28- or 72-byte user record, added or replaced by index.</summary>
    Private Function WriteUser(B As Byte()) As Cmd
        If B.Length <> 28 AndAlso B.Length <> 72 Then Return Cmd.Reply_Error
        Dim U As New User With {.Index = BitConverter.ToUInt16(B, 0), .Privilege = CByte(B(2) \ 2), .Enabled = (B(2) And 1) = 0}
        If B.Length = 72 Then
            U.Password = Str0(B, 3, 8) : U.Name = Str0(B, 11, 24) : U.Card = BitConverter.ToUInt32(B, 35)
            U.Group = CByte(Val(Str0(B, 40, 7))) : U.Code = Str0(B, 48, 24)
        Else
            U.Password = Str0(B, 3, 5) : U.Name = Str0(B, 8, 8) : U.Card = BitConverter.ToUInt32(B, 16)
            U.Group = B(21) : U.Code = CStr(BitConverter.ToUInt32(B, 24))
        End If
        Dim Old As Integer = Users.FindIndex(Function(X) X.Index = U.Index)
        If Old >= 0 Then
            Users(Old) = U
        ElseIf Users.Count >= CInt(Device("MaxUsers")) Then
            Return Cmd.Reply_Error
        Else
            Users.Add(U)
        End If
        Return Cmd.Reply_OK
    End Function

    Private Function DeleteUser(Index As UShort) As Boolean
        For F As Integer = 0 To 15
            Fingers.Remove(Index * 16 + F)
        Next
        Return Users.RemoveAll(Function(X) X.Index = Index) > 0
    End Function

    Private Function WriteFinger(UserIndex As UShort, Finger As Byte, Template As Byte()) As Cmd
        If Finger > 15 OrElse Template.Length = 0 OrElse Not Users.Exists(Function(X) X.Index = UserIndex) Then Return Cmd.Reply_Error
        If Not Fingers.ContainsKey(UserIndex * 16 + Finger) AndAlso Fingers.Count >= CInt(Device("MaxFingerprints")) Then Return Cmd.Reply_Error
        Fingers(UserIndex * 16 + Finger) = Template
        Return Cmd.Reply_OK
    End Function

    ''' <summary>ClearData: no byte = all; 1 log, 2 templates, 3/5 users (and their templates), 4/6 nothing kept, 17 work codes.</summary>
    Private Function Clear(What As Byte) As Boolean
        Select Case What
            Case 0 : Users.Clear() : Fingers.Clear() : Punches.Clear() : WorkCodes.Clear()
            Case 1 : Punches.Clear()
            Case 2 : Fingers.Clear()
            Case 3, 5 : Users.Clear() : Fingers.Clear()
            Case 4, 6
            Case 17 : WorkCodes.Clear()
            Case Else : Return False
        End Select
        Return True
    End Function

    ''' <summary>ExtraSmall 8, Small 16 or Long 40 bytes, chosen as ZTerm.AttendanceLogFormat does.</summary>
    Private Function PunchRecord(P As Punch) As Byte()
        Dim U As User = Users.Find(Function(X) X.Code = P.Code)
        Dim Index As UShort = If(U Is Nothing, 0US, U.Index)
        Dim Time As Byte() = BitConverter.GetBytes(EncodeTime(P.Time))
        Dim B As Byte()
        If LongFormat() Then        ' u16 index, code Cstr[24], u8 verify, u32 time, u8 state, u32 workcode, 4 reserved
            B = New Byte(39) {}
            Array.Copy(BitConverter.GetBytes(Index), 0, B, 0, 2) : Put(B, 2, 24, P.Code) : B(26) = P.Verify
            Array.Copy(Time, 0, B, 27, 4) : B(31) = P.State : Array.Copy(BitConverter.GetBytes(P.WorkCode), 0, B, 32, 4)
        ElseIf GetOption("~ExtendFmt").Trim() = "1" Then    ' u32 code, u32 time, u8 verify, u8 state, 2 reserved, u32 workcode
            B = New Byte(15) {}
            Array.Copy(BitConverter.GetBytes(CUInt(Val(P.Code))), 0, B, 0, 4) : Array.Copy(Time, 0, B, 4, 4)
            B(8) = P.Verify : B(9) = P.State : Array.Copy(BitConverter.GetBytes(P.WorkCode), 0, B, 12, 4)
        Else                        ' u16 index, u8 verify, u32 time, u8 state
            B = New Byte(7) {}
            Array.Copy(BitConverter.GetBytes(Index), 0, B, 0, 2) : B(2) = P.Verify : Array.Copy(Time, 0, B, 3, 4) : B(7) = P.State
        End If
        Return B
    End Function

    Private Function WorkCodeRecord(Code As Integer) As Byte()
        Dim B(35) As Byte
        Put(B, 2, 9, CStr(Code)) : Put(B, 11, 25, WorkCodes(Code))
        Return B
    End Function

    ''' <summary>20 Int32 + 3 for faces: users at 4, templates 6, log 8, capacities 14-16, free 17-19.</summary>
    Private Function MemoryStatus() As Byte()
        Dim V(22) As Integer
        V(4) = Users.Count : V(6) = Fingers.Count : V(8) = Punches.Count
        V(14) = CInt(Device("MaxFingerprints")) : V(15) = CInt(Device("MaxUsers")) : V(16) = CInt(Device("MaxPunches"))
        V(17) = V(14) - V(6) : V(18) = V(15) - V(4) : V(19) = V(16) - V(8)
        Return V.SelectMany(Function(X) BitConverter.GetBytes(X)).ToArray()
    End Function

    Private Shared Function ReadOnlyOption(Key As String) As Boolean
        Return {"~SerialNumber", "~Platform", "~ProductTime", "MAC"}.Contains(Key.Trim(), StringComparer.OrdinalIgnoreCase)
    End Function

    ''' <summary>Stores an option; COMKey is the PIN for the next Connect; a new loopback address or port takes effect on Disconnect/Restart.</summary>
    Private Function WriteOption(Key As String, Value As String) As Cmd
        Dim IP As IPAddress = Nothing
        If Key.Equals("IPAddress", StringComparison.OrdinalIgnoreCase) AndAlso Not (IPAddress.TryParse(Value, IP) AndAlso IPAddress.IsLoopback(IP)) Then Return Cmd.Reply_Error
        If {"IPAddress", "UDPPort", "TCPPort"}.Contains(Key, StringComparer.OrdinalIgnoreCase) AndAlso GetOption(Key) <> Value Then NetChanged = True
        SetOption(Key, Value)
        Return Cmd.Reply_OK
    End Function

    Private Function Clock() As Date
        Dim T As Date = Date.Now + ClockOffset
        Return T.AddTicks(-(T.Ticks Mod TimeSpan.TicksPerSecond))
    End Function

    ''' <summary>As ZTerm.EncodeDateTime: ((Y-2000)*372 + (M-1)*31 + D-1)*86400 + h*3600 + m*60 + s.</summary>
    Private Shared Function EncodeTime(T As Date) As UInteger
        Return CUInt((((T.Year - 2000) * 12 * 31 + (T.Month - 1) * 31 + T.Day - 1) * 24L + T.Hour) * 3600L + T.Minute * 60 + T.Second)
    End Function

    Private Shared Function DecodeTime(V As UInteger) As Date
        Return New Date(CInt(V \ 86400 \ 372) + 2000, CInt(V \ 86400 \ 31 Mod 12) + 1, CInt(V \ 86400 Mod 31) + 1).AddSeconds(V Mod 86400)
    End Function
#End Region

#Region " Helpers and console "
    Private Shared Sub Put(B As Byte(), Offset As Integer, Size As Integer, Text As String)
        Dim T As Byte() = Encoding.Default.GetBytes(If(Text, ""))
        Array.Copy(T, 0, B, Offset, Math.Min(T.Length, Size))
    End Sub

    ''' <summary>Text up to the first NUL.</summary>
    Private Shared Function Str0(B As Byte(), Offset As Integer, Size As Integer) As String
        Dim Length As Integer = 0
        While Length < Size AndAlso Offset + Length < B.Length AndAlso B(Offset + Length) <> 0
            Length += 1
        End While
        Return Encoding.Default.GetString(B, Offset, Length)
    End Function

    Private Shared Function CStr0(Text As String) As Byte()
        Return Encoding.Default.GetBytes(Text & Chr(0))
    End Function

    ''' <summary>punch code [verify] [state] [workcode] | rfid card | dump; events go to sessions that registered them.</summary>
    Public Function ConsoleCommand(Line As String) As String
        Dim W As String() = Line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
        If W.Length = 0 Then Return ""
        Select Case W(0).ToLowerInvariant()
            Case "punch"
                If W.Length < 2 Then Return "punch <code> [verify] [state] [workcode]"
                Dim P As New Punch With {.Code = W(1), .Time = Clock(), .Verify = CByte(If(W.Length > 2, W(2), "1")),
                                         .State = CByte(If(W.Length > 3, W(3), "0")), .WorkCode = CUInt(If(W.Length > 4, W(4), "0"))}
                Punches.Add(P)
                ' code Cstr[24], u8 verify, u8 state, time yy mm dd hh mm ss
                Dim Data(31) As Byte
                Put(Data, 0, 24, P.Code) : Data(24) = P.Verify : Data(25) = P.State
                Data(26) = CByte(P.Time.Year - 2000) : Data(27) = CByte(P.Time.Month) : Data(28) = CByte(P.Time.Day)
                Data(29) = CByte(P.Time.Hour) : Data(30) = CByte(P.Time.Minute) : Data(31) = CByte(P.Time.Second)
                Return String.Format("punch stored ({0} in log); sent to {1}", Punches.Count, SendEvent(1, Data))
            Case "rfid"
                If W.Length < 2 Then Return "rfid <card>"
                Return "sent to " & SendEvent(&H400, BitConverter.GetBytes(CUInt(W(1))).Concat({CByte(&H98)}).ToArray())
            Case "dump"
                Return String.Format("users {0}, templates {1}, punches {2}, work codes {3}, sessions {4}, clock {5:yyyy-MM-dd HH:mm:ss}, options: {6}",
                    Users.Count, Fingers.Count, Punches.Count, WorkCodes.Count, Sessions.Count, Clock(), String.Join("; ", Options.Select(Function(KV) KV.Key & "=" & KV.Value)))
            Case Else
                Return "commands: punch <code> [verify] [state] [workcode] | rfid <card> | dump"
        End Select
    End Function

    ''' <summary>Real-time event: RegEvent, SessionID = event code, ReplyID 0.</summary>
    Private Function SendEvent(Code As UShort, Data As Byte()) As Integer
        Dim N As Integer = 0
        For Each S As Session In Sessions.Where(Function(X) (X.EventMask And Code) <> 0).ToList()
            Try
                S.Send(New Pkt(Cmd.RegEvent, Code, 0, Data))
                N += 1
            Catch ex As Exception
                Forget(S)
            End Try
        Next
        Return N
    End Function
#End Region

End Class
