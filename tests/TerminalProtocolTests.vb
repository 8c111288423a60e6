Imports System.Threading
Imports Xunit
Imports ZENMEFEN.ZLib

''' <summary>002's ZTerm against the terminal stand-in on 127.0.7.x, and ZPacket's wire rules</summary>
Public Class TerminalProtocolTests

    Private Shared Function Connected(ByVal URI As String, Optional ByVal Pin As Integer = 0) As ZTerm
        Dim T As ZTerm = ZTermFactory.Create(URI)
        Assert.Equal(ConnectResult.OK, T.Connect(Pin))
        Return T
    End Function

    <Fact>
    Public Sub Connect_WithoutPinAndWithPinWrongPinRefused()
        Using Open As New StandIn("127.0.7.1", ExtraArgs:="-q"),
              Locked As New StandIn("127.0.7.2", StandIn.DefaultSeed.Replace("COMKey=0", "COMKey=4321"), "-q")
            Using T As ZTerm = Connected("UDP://127.0.7.1:4370")
                Assert.Equal("ZSTUB000001", T.SerialNumber)
            End Using
            Using T As ZTerm = Connected("TCP://127.0.7.2:4370", 4321)
                Assert.Equal("Ingresso", T.ReadConfig("PWName"))
                T.Disconnect()
                Assert.False(T.Connected)
            End Using
            Using T As ZTerm = ZTermFactory.Create("UDP://127.0.7.2")
                Assert.Equal(ConnectResult.Unauthorized, T.Connect(1234))
                Assert.False(T.Connected)
                Assert.Throws(Of ZTermCommException)(Sub() T.EnableDevice())
                ' The PinRequest event is asked once for another PIN
                AddHandler T.PinRequest, Sub(s, e) e.Pin = 4321
                Assert.Equal(ConnectResult.Connected, T.Connect(1234))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Users_ReadWriteAndDelete()
        Using S As New StandIn("127.0.7.3", ExtraArgs:="-q"), T As ZTerm = Connected("UDP://127.0.7.3")
            Dim Users As UsersList = T.ReadUsers()
            Assert.Equal({"677789", "1001", "1002", "1003"}, Users.Select(Function(U) U.Code))
            Dim Mario As UserInfo = Users.ItemByCode("1001")
            Assert.Equal("Mario Rossi", Mario.Name)
            Assert.Equal(1234567UL, Mario.Card)
            Assert.Equal(UserPrivileges.SuperUser, Users.ItemByCode("677789").Privilege)
            Assert.False(Users.ItemByCode("1003").Valid)

            Dim Added As UserInfo = T.WriteUser(New UserInfo With {.Code = "2001", .Name = "Nuovo Utente", .Password = "55"})
            Assert.Equal(5US, Added.Index)
            Dim Back As UserInfo = T.ReadUsers().ItemByCode("2001")
            Assert.Equal({"Nuovo Utente", "55"}, {Back.Name, Back.Password})

            Assert.True(T.DeleteUserByCode("2001"))
            Assert.False(T.DeleteUserByCode("2001"))
            Assert.Null(T.ReadUsers().ItemByCode("2001"))
            T.ClearData(ClearDataEnum.UsersOnly)
            Assert.Empty(T.ReadUsers())
        End Using
    End Sub

    <Theory>
    <InlineData("127.0.7.4", "UDP", "-q")>
    <InlineData("127.0.7.5", "UDP", "-q -f 48")>
    <InlineData("127.0.7.6", "TCP", "-q -f 48")>
    Public Sub AttendanceLog_ReadAndClearAsOnePacketOrChunked(ByVal Address As String, ByVal Protocol As String, ByVal Args As String)
        Using S As New StandIn(Address, ExtraArgs:=Args), T As ZTerm = Connected(Protocol & "://" & Address)
            Dim Chunks As Integer = 0
            AddHandler T.DataDownloadProgress, Sub(sender, e) Chunks += 1
            Dim Log As AttendanceRecord() = T.ReadAttendanceLog(False)
            Assert.Equal(If(Args.Contains("-f"), 4, 1), Chunks) ' 4 + 4 * 40 bytes
            Assert.Equal({"1001", "1002", "1001", "1002"}, Log.Select(Function(R) R.GetUserCode()))
            Dim Last As AttendanceRecord = Log(3)
            Assert.Equal(New Date(2024, 1, 15, 17, 2, 59), Last.DateTime)
            Assert.Equal({1, 2}, {CInt(Last.Status), CInt(Last.WorkCode)})
            Assert.Equal(AttendanceType.RFID, Last.Type)

            Assert.Equal(4, T.ReadAttendanceLog(True).Length)
            Assert.Null(T.ReadAttendanceLog(True))
        End Using
    End Sub

    <Fact>
    Public Sub AttendanceLog_ExtraSmallRecordsGiveTheUsersCode()
        Dim Seed As String = StandIn.DefaultSeed.Replace("~Platform=ZMM220_TFT", "~Platform=ZEM500").Replace("~ExtendFmt=1", "~ExtendFmt=0")
        Using S As New StandIn("127.0.7.8", Seed, "-q"), T As ZTerm = Connected("UDP://127.0.7.8")
            Assert.Equal(AttendanceLogFormat.ExtraSmall, T.AttendanceLogFormat)
            Assert.Equal({"1001", "1002", "1001", "1002"}, T.ReadAttendanceLog(False).Select(Function(R) R.GetUserCode()))
        End Using
    End Sub

    <Fact>
    Public Sub Tcp_TerminalClosingTheConnectionDisconnects()
        Dim S As New StandIn("127.0.0.41", ExtraArgs:="-q")
        Using T As ZTerm = Connected("TCP://127.0.0.41")
            S.Dispose() ' the terminal's end of the connection closes
            For I As Integer = 1 To 50
                If Not T.Connected Then Exit For
                Thread.Sleep(100)
            Next
            Assert.False(T.Connected)
        End Using
    End Sub

    ''' <summary>The record of a punch given on the stand-in's console, once it is in the log</summary>
    Private Shared Function WaitForPunch(ByVal T As ZTerm, ByVal Code As String) As AttendanceRecord
        For I As Integer = 1 To 50
            Dim Found As AttendanceRecord = If(T.ReadAttendanceLog(False), {}).FirstOrDefault(Function(R) R.GetUserCode() = Code)
            If Found IsNot Nothing Then Return Found
            Thread.Sleep(100)
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub OptionsWorkCodesAndClock()
        Using S As New StandIn("127.0.7.7", ExtraArgs:="-q"), T As ZTerm = Connected("UDP://127.0.7.7")
            Assert.True(T.ReadOption(ConfigKeyEnum.KeyPadBeep))
            T.WriteOption(ConfigKeyEnum.AbilitaBeepTastiera, False)
            Assert.Equal("0", T.ReadConfig("KeyPadBeep"))
            T.WriteConfig(ConfigKeyEnum.VolumeDiffusioneAudio, 40)
            Assert.Equal("40", T.ReadConfig(ConfigKeyEnum.VOLUME))
            Assert.Throws(Of ApplicationException)(Sub() T.WriteConfig("~SerialNumber", "X"))
            Assert.Equal("ZSTUB000001", T.ReadConfig("~SerialNumber"))

            Assert.Equal({"000000001 Ordinario", "000000002 Trasferta"}, T.GetAllWorkcodes().Select(Function(W) W.ToString))
            T.WriteWorkCode(7, "Smart working")
            T.DeleteWorkCode(1)
            Assert.Equal({"2 Trasferta", "7 Smart working"}, T.GetAllWorkcodes().Select(Function(W) W.Code & " " & W.Description))
            T.ClearWorkcodes()
            Assert.Empty(T.GetAllWorkcodes())

            T.SetDateTime(New Date(2030, 6, 15, 10, 20, 30))
            S.Command("punch 1003")
            Dim Punched As Date = WaitForPunch(T, "1003").DateTime
            Assert.InRange(Punched, New Date(2030, 6, 15, 10, 20, 30), New Date(2030, 6, 15, 10, 21, 30))
        End Using
    End Sub

    ''' <summary>A ZTerm whose transport answers each packet sent with the packets Script gives</summary>
    Private Class ScriptedTerm
        Inherits ZTerm
        Public Script As Func(Of ZPacket, ZPacket())
        Public ReadOnly Sent As New List(Of ZPacket)

        Public Sub New(ByVal Script As Func(Of ZPacket, ZPacket()))
            Me.Script = Script
            TimeoutMSec = 100
        End Sub
        Public Sub SetLastReplyID(ByVal ID As Integer)
            pLastReplyID = ID
        End Sub
        Protected Overrides Function OnSend(ByVal Packet As ZPacket) As ZPacket
            Sent.Add(Packet)
            For Each R As ZPacket In Script(Packet)
                OnReceive(R)
            Next
            Return Packet
        End Function
        Public Overrides ReadOnly Property URI As String
            Get
                Return "TEST://"
            End Get
        End Property
        Protected Overrides Function OnClone() As Object
            Return Nothing
        End Function
        Protected Overrides Function OnCommConnect() As Boolean
            Return True
        End Function
        Protected Overrides Function OnCommDisconnect() As Boolean
            Return True
        End Function
    End Class

    Private Shared Function Reply(ByVal Command As ZPacket.CommandEnum, ByVal ReplyID As Integer) As ZPacket
        Return New ZPacket(Command, &H1234US, CUShort(ReplyID And &HFFFF))
    End Function

    <Fact>
    Public Sub ZPacket_ReplyIDRules()
        Dim Mode As String = "ok"
        Dim T As New ScriptedTerm(Function(P)
                                      Select Case Mode
                                          Case "stale" : Return {Reply(ZPacket.CommandEnum.Reply_Error, P.ReplyID - 1), Reply(ZPacket.CommandEnum.Reply_OK, P.ReplyID)}
                                          Case "ahead" : Return {Reply(ZPacket.CommandEnum.Reply_OK, P.ReplyID + 1)}
                                          Case "none" : Return {}
                                          Case Else : Return {Reply(ZPacket.CommandEnum.Reply_OK, P.ReplyID)}
                                      End Select
                                  End Function)
        Assert.Equal(ConnectResult.Connected, T.Connect())
        T.EnableDevice()
        ' Each send takes the next reply ID and the session the terminal gave
        Assert.Equal({1US, 2US}, T.Sent.Select(Function(P) P.ReplyID))
        Assert.Equal(&H1234US, T.Sent(1).SessionID)
        Mode = "stale"
        T.EnableDevice()
        Mode = "ahead"
        Assert.Equal(ZTermCommException.ErrorEnum.Reply_SynchroError, Assert.Throws(Of ZTermCommException)(Sub() T.EnableDevice()).ErrorID)
        Mode = "none"
        T.Sent.Clear()
        Assert.Equal(ZTermCommException.ErrorEnum.Reply_Timeout, Assert.Throws(Of ZTermCommException)(Sub() T.EnableDevice()).ErrorID)
        Assert.Equal({5US, 6US, 7US}, T.Sent.Select(Function(P) P.ReplyID))
        Mode = "ok"
        T.SetLastReplyID(65535)
        T.EnableDevice()
        Assert.Equal(0US, T.Sent.Last().ReplyID)
    End Sub

    <Fact>
    Public Sub Connect_PinAskedButAuthNotAnsweredFails()
        Dim AuthRefusals As Integer = 0 ' Auth packets refused before the terminal goes silent
        Dim T As New ScriptedTerm(Function(P)
                                      If P.Command = ZPacket.CommandEnum.Auth Then
                                          If AuthRefusals = 0 Then Return {}
                                          AuthRefusals -= 1
                                      End If
                                      Return {Reply(ZPacket.CommandEnum.Reply_Unauthorized, P.ReplyID)}
                                  End Function)
        Assert.Equal(ConnectResult.Failed, T.Connect(1234))
        ' The same once the stored PIN is refused and PinRequest gives another
        AuthRefusals = 1
        AddHandler T.PinRequest, Sub(s, e) e.Pin = 4321
        Assert.Equal(ConnectResult.Failed, T.Connect(1234))
        Assert.False(T.Connected)
    End Sub

    <Fact>
    Public Sub ZPacket_ChecksumAndFraming()
        Assert.Equal({&HE8, &H3, &H16, &HFC, 0, 0, 1, 0}, New ZPacket(ZPacket.CommandEnum.Connect, 0, 1).GetRawBuf().Select(Function(B) CInt(B)))
        ' Odd last byte as its own low byte; end-around carry
        Assert.Equal({&HD5, &HFB}, New ZPacket(ZPacket.CommandEnum.Connect, 0, 1, {&H41}).GetRawBuf().Skip(2).Take(2).Select(Function(B) CInt(B)))
        Assert.Equal({&H14, &HFC}, New ZPacket(ZPacket.CommandEnum.Connect, 0, 1, {&HFF, &HFF, 2, 0}).GetRawBuf().Skip(2).Take(2).Select(Function(B) CInt(B)))

        Dim Tcp As Byte() = New ZPacket(ZPacket.CommandEnum.Reply_OK, 7, 9, {1, 2, 3}, Nothing, ZPacket.ProtocolEnum.TCP).GetRawBuf()
        Assert.Equal({&H50, &H50, &H82, &H7D, 11, 0, 0, 0}, Tcp.Take(8).Select(Function(B) CInt(B)))
        Dim Back As New ZPacket(Tcp, Nothing, ZPacket.ProtocolEnum.TCP)
        Assert.Equal({&H7D0, 7, 9}, {CInt(Back.Command), CInt(Back.SessionID), CInt(Back.ReplyID)})
        Assert.Equal({1, 2, 3}, Back.Data.Select(Function(B) CInt(B)))
        Assert.Equal(New ZPacket(ZPacket.CommandEnum.Reply_OK, 7, 9, {1, 2, 3}).GetRawBuf(), Tcp.Skip(8).ToArray())
    End Sub

End Class
