Imports ZENMEFEN.ZLib.ZPacket
Imports ZENMEFEN.ZLib.ZTermCommException
Imports System.Threading
Imports System.Reflection

Partial Public MustInherit Class ZTerm
    Implements IDisposable, System.ICloneable

#Region "Members"

#End Region

#Region "User management"

    ''' <summary>Installs a user in the terminal, modifing the data if it already exists</summary>
    ''' <param name="User">User information</param>
    ''' <returns>The UserInfo actually written on the terminal (e.g.: when 
    ''' user code is null a unique, not in use code is generated)</returns>
    Public Overridable Function WriteUser(ByVal User As UserInfo) As UserInfo
        CheckConnected(True, True)

        ' An empty code is turned into Nothing so it counts as missing below.
        If User.Code = "" Then User.Code = Nothing

        ' An Index of Nothing is 0. When both index and code are missing, both are generated.
        ' When only one is known, the other is looked up. When both are given, they are sent
        ' as they are.
        If User.Index = Nothing AndAlso User.Code Is Nothing Then
            User.Code = Me.Users.GetFreeCode()
            User.Index = Me.Users.GetFreeIndex()
        ElseIf User.Index = Nothing AndAlso User.Code IsNot Nothing Then
            User.Index = Me.Users.GetIndexByCode(User.Code)
        ElseIf User.Index > Nothing AndAlso User.Code Is Nothing Then
            User.Code = Me.Users.GetCodeByIndex(User.Index)
        End If

        'Cut user input data
        If User.Code.Length > Me.UserCodeMaxLength(False) Then User.Code = User.Code.Substring(0, Me.UserCodeMaxLength(False))
        ' Password and name are cut to 8 and 24 characters before the raw record is built. The
        ' truncated values are what is returned and cached.
        If User.Password IsNot Nothing AndAlso User.Password.Length > 8 Then User.Password = User.Password.Substring(0, 8)
        If User.Name.Length > 24 Then User.Name = User.Name.Substring(0, 24)

        ' The cache below is touched only after this call returns, so a communication
        ' exception leaves Users unchanged.
        SendAndWaitReply(ZPacket.CommandEnum.WriteDB, User.GetRawBuf(Me.UserFormat), Nothing, ZPacket.CommandEnum.Reply_OK)

        ' Add the user to user table
        Me.Users.RemoveByIndex(User.Index)
        ' Removing by index before Add keeps one cached entry per index, even when the code
        ' changed.
        Me.Users.Add(User)

        Return User
    End Function

    ''' <summary>Deletes the user with the specified index</summary>
    ''' <param name="Index">user index</param>
    ''' <returns>True if user removed</returns>
    Public Overridable Function DeleteUserByIndex(ByVal Index As UInt16) As Boolean
        CheckConnected(True, True)

        ' Only Reply_OK and Reply_Error are accepted; any other reply throws NonExpectedReply.
        ' The index travels as two bytes in machine byte order, which is little-endian on
        ' Windows.
        Dim ReplyPacket As ZPacket = Me.SendAndWaitReply(ZPacket.CommandEnum.DeleteUser, BitConverter.GetBytes(Index), Nothing, ZPacket.CommandEnum.Reply_OK, ZPacket.CommandEnum.Reply_Error)
        If ReplyPacket.Command = ZPacket.CommandEnum.Reply_OK Then
            ' pUsers is used directly rather than the Users property, so a delete never loads
            ' the whole user table just to drop one entry.
            If pUsers IsNot Nothing AndAlso pUsers.Count > 0 Then pUsers.RemoveByIndex(Index)

            Return True
        ElseIf ReplyPacket.Command = ZPacket.CommandEnum.Reply_Error Then
            ' Also remove user if deletion generates an error. This happen 
            ' when terminal firmware is normal but inner user not exists.
            '    <20.11.2014> This is the case of corrupted usertable dump (first terminal versions)

            If pUsers IsNot Nothing AndAlso pUsers.Count > 0 Then pUsers.RemoveByIndex(Index)

            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>Delete the user with the specified code</summary>
    ''' <param name="Code">user code</param>
    ''' <returns>True if user removed</returns>
    Public Overridable Function DeleteUserByCode(ByVal Code As String) As Boolean
        CheckConnected(True, True)
        ' The code is resolved through Users, which may load the user table. An unknown code
        ' returns False without contacting the terminal.
        Dim Index As UserInfo = Me.Users.ItemByCode(Code)
        If Index Is Nothing Then Return False
        Return Me.DeleteUserByIndex(Index.Index)
    End Function

#End Region

#Region "Fingerprint support"

    ''' <summary>Reads a single fingerprint template</summary>
    ''' <param name="UserIndex">User index</param>
    ''' <param name="FingerIndex">Index finger position (0..9)</param>
    ''' <returns>The ZFingerprint read</returns>
    ''' <remarks>Differently from similar function ReadFingerprints() in this case 
    ''' user existence in not checked</remarks>
    Public Function ReadFingerprint(ByVal UserIndex As UInt16, ByVal FingerIndex As Byte) As FingerprintInfo
        ' Request layout: bytes 0..1 hold the user index and byte 2 the finger index.
        Dim Buf As Byte() = New Byte(2) {}

        CheckConnected(True, True)

        System.Array.Copy(BitConverter.GetBytes(UserIndex), 0, Buf, 0, 2)
        Buf(2) = FingerIndex

        Dim Packet As ZPacket = SendAndWaitReply(ZPacket.CommandEnum.ReadUsers, Buf, Nothing, ZPacket.CommandEnum.Reply_OK)
        Dim Fingerprint As New FingerprintInfo(UserIndex, FingerIndex, Packet.Data)

        ' The cache is updated only if it is already loaded. An existing template for the same
        ' user and finger is replaced.
        If pFingerprints IsNot Nothing Then
            Dim f As FingerprintInfo = pFingerprints.GetUserFingerprint(UserIndex, FingerIndex)
            If f IsNot Nothing Then
                pFingerprints.Remove(f)
            End If
            pFingerprints.Add(Fingerprint)
        End If

        Return Fingerprint
    End Function

    ''' <summary>Delete the specified fingerprint</summary>
    ''' <param name="UserIndex">user index</param>
    ''' <param name="FingerprintIndex">Index (0..9) of the fingerprint</param>
    ''' <returns>True for successful operation</returns>
    Public Function DeleteFingerprint(ByVal UserIndex As UInt16, ByVal FingerprintIndex As Byte) As Boolean
        Dim Buf As Byte() = New Byte(2) {}

        CheckConnected(True, True)

        System.Array.Copy(BitConverter.GetBytes(UserIndex), Buf, 2)
        Buf(2) = FingerprintIndex

        ' 4000 ms is added to the base timeout. An error reply returns False and leaves the
        ' cache untouched; any other unexpected reply throws.
        Dim p As ZPacket = SendAndWaitReply(ZPacket.CommandEnum.DeleteFingerTemplate, Buf, 4000, ZPacket.CommandEnum.Reply_OK, ZPacket.CommandEnum.Reply_Error)
        If p.Command = ZPacket.CommandEnum.Reply_OK Then
            If pFingerprints IsNot Nothing Then
                Dim f As FingerprintInfo = pFingerprints.GetUserFingerprint(UserIndex, FingerprintIndex)
                If f IsNot Nothing Then
                    pFingerprints.Remove(f)
                End If
            End If
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>Writes to the terminal a fingerprint template</summary>
    ''' <param name="Fingerprint">Fingerprint to write, including userIndex and fingerprint index</param>
    ''' <remarks>If supported write fingerprints using extended algorithm V10</remarks>
    Public Sub WriteFingerprint(ByVal Fingerprint As FingerprintInfo)
        CheckConnected(True, True)
        Me.WriteFingerprint(Fingerprint.UserIndex, Fingerprint.FingerprintIndex, Fingerprint.Template)
    End Sub

    ''' <summary>Writes to the terminal a fingerprint template</summary>
    ''' <param name="UserIndex">User Index</param>
    ''' <param name="FingerprintIndex">Fingerprint index (0..9)</param>
    ''' <param name="Template">Fingerprint template</param>
    ''' <remarks>The function uses the given algorithm or, if UseConfigured, the configured one: version 9 will be 
    ''' written using command WriteUsers, version 10 uses a sequence of commands. See 
    ''' comments to algorithm V10 to learn about implementation details</remarks>
    Public Sub WriteFingerprint( _
        ByVal UserIndex As UInt16, _
        ByVal FingerprintIndex As Byte, _
        ByVal Template As Byte(), _
        Optional ByVal Algorithm As FingerprintAlgorithmEnum = FingerprintAlgorithmEnum.UseConfigured _
        )
        Dim p As ZPacket
        Dim Buf As Byte()

        CheckConnected(True, True)

        ' UseConfigured is resolved here so the Select below sees a concrete algorithm.
        If Algorithm = FingerprintAlgorithmEnum.UseConfigured Then Algorithm = Me.FingerprintAlgorithm(False)

        Select Case Algorithm
            Case FingerprintAlgorithmEnum.Alg9
                ' An upper bound of 6 + length - 2 gives length + 5 bytes: 2 for the user
                ' index, 1 for the finger, 2 for the template length, then the template. For
                ' example, a 500-byte template makes a 505-byte payload.
                Buf = New Byte(6 + Template.Length - 2) {}

                System.Array.Copy(BitConverter.GetBytes(UserIndex), Buf, 2)
                Buf(2) = FingerprintIndex

                ' CType to UInt16 is a checked conversion, so a template longer than 65535
                ' bytes throws OverflowException before anything is sent.
                System.Array.Copy(BitConverter.GetBytes(CType(Template.Length, UInt16)), 0, Buf, 3, 2)

                System.Array.Copy(Template, 0, Buf, 5, Template.Length)

                ' 1000 ms is added to the base timeout on each attempt.
                p = SendAndWaitReply(ZPacket.CommandEnum.WriteUsers, Buf, 1000, ZPacket.CommandEnum.Reply_OK)

            Case FingerprintAlgorithmEnum.Alg10
                '           *** ALGORITHM V10 ***
                ' 
                ' Step 1: PrepareData
                '         It declares to the terminal expected fingerprint data size
                '           Data parameter:
                '             Bytes 0..3 Integer Total data size 
                ' Step 2: Data
                '         It writes fingerprint data sending multiple data frames 
                '         if necessary. 
                '           Data parameter:
                '             Variable length data
                ' Step 3: <unknown>
                '         It is an unknown command (0x77), sent without data
                ' Step 4: WriteExtendedFingerprint
                '         It writes fingerprint data
                '           Data parameter:
                '             Bytes 0..1 Integer UserIndex
                '             Byte 2     Finger index
                '             Byte 3     Flag, always 1
                '             Bytes 4..5 Integer Fingerprint length
                ' Step 5: Done
                '         It does something
                '           Data parameter: none
                Const MaxBlockSizeUDP As Integer = 512
                Const MaxBlockSizeTCP As Integer = 2 * 1024

                Dim BlockSize As Integer          '  Estimated data block size, may be refined a bit
                ' This is an exact type test. Only ZTermUDP itself uses 512-byte frames; any
                ' other type, including one derived from ZTermUDP, uses 2048.
                If Me.GetType Is GetType(ZTermUDP) Then
                    BlockSize = MaxBlockSizeUDP
                Else
                    BlockSize = MaxBlockSizeTCP
                End If

                '  ***  STEP 1: PrepareData
                If Template.Length > BlockSize Then
                    ' For a large template, 8 bytes declare the total size and the frame size.
                    ' For example, a 1200-byte template over UDP gives 1200 in bytes 0..3 and
                    ' 512 in bytes 4..7, followed by Data frames of 512, 512 and 176 bytes.
                    Buf = New Byte(&H7) {}
                    System.Array.Copy(BitConverter.GetBytes(Template.Length), Buf, 4)
                    System.Array.Copy(BitConverter.GetBytes(BlockSize), 0, Buf, 4, 4)
                    p = Me.SendAndWaitOKReply(ZPacket.CommandEnum.PrepareData, Buf)

                    '  ***  STEP 2: Data
                    Dim iSrc As Integer = 0                ' Index source array
                    While iSrc < Template.Length
                        ' A remainder exactly equal to BlockSize takes the full-block branch.
                        ' Either way the frame ends at the end of the template.
                        If Template.Length - iSrc < BlockSize Then
                            ' Last fingerprint frame
                            ReDim Buf(Template.Length - iSrc - 1)
                            System.Array.Copy(Template, iSrc, Buf, 0, Template.Length - iSrc)
                        Else
                            ' Fingerprint in the middle
                            ReDim Buf(BlockSize - 1)
                            System.Array.Copy(Template, iSrc, Buf, 0, BlockSize)
                        End If

                        p = Me.SendAndWaitOKReply(ZPacket.CommandEnum.Data, Buf, True, 1000)

                        ' Advances by a full BlockSize even after the short last frame, which
                        ' is what ends the loop.
                        iSrc += BlockSize
                    End While
                Else
                    ' Small fingerprint
                    Buf = New Byte(3) {}
                    ' A template of exactly BlockSize bytes or fewer takes this path: a 4-byte
                    ' PrepareData holding only the size, then one Data frame.
                    System.Array.Copy(BitConverter.GetBytes(Template.Length), Buf, 4)
                    p = Me.SendAndWaitOKReply(ZPacket.CommandEnum.PrepareData, Buf)

                    '  ***  STEP 2: Data
                    p = Me.SendAndWaitOKReply(ZPacket.CommandEnum.Data, Template, True, 1000)
                End If

                '  ***  STEP 3: <unknown>
                p = Me.SendAndWaitOKReply(CType(&H77, ZPacket.CommandEnum), Nothing, True, 1000)

                '  ***  STEP 4: WriteExtendedFingerprint
                Buf = New Byte(5) {}
                System.Array.Copy(BitConverter.GetBytes(UserIndex), Buf, 2)
                Buf(2) = FingerprintIndex
                Buf(3) = &H1
                ' Only the low two bytes of the Int32 length are copied, into bytes 4..5.
                System.Array.Copy(BitConverter.GetBytes(Template.Length), 0, Buf, 4, 2)
                p = Me.SendAndWaitOKReply(ZPacket.CommandEnum.WriteExtendedFingerprint, Buf)

                '  ***  STEP 5: Done
                p = Me.SendAndWaitOKReply(ZPacket.CommandEnum.FreeData)

                '  *** Algorithm Not Implemented
            Case Else
                Throw New ArgumentException("Algorithm " & Algorithm.ToString & " not expected")
        End Select

        ' p is the reply to the last command sent. On the V10 path SendAndWaitOKReply has
        ' already thrown on an error or on repeated timeouts. On the V9 path p is Nothing when
        ' every retry timed out.
        If p IsNot Nothing AndAlso p.Command = ZPacket.CommandEnum.Reply_OK Then
            ' The machine responded positively
            ' Add the fingerprint to fingerprint table
            If pFingerprints IsNot Nothing Then
                Dim f As FingerprintInfo = pFingerprints.GetUserFingerprint(UserIndex, FingerprintIndex)
                If f IsNot Nothing Then
                    pFingerprints.Remove(f)
                End If
                pFingerprints.Add(New FingerprintInfo(UserIndex, FingerprintIndex, Template))
            End If
        Else
            If p Is Nothing Then
                Throw New ZTermCommException(ZTermCommException.ErrorEnum.Reply_Timeout, "No reply from device")
            Else
                Dim ReplyText As String
                ' In an error reply the terminal's reason code is carried in the SessionID
                ' field. Codes without a text are reported by number.
                Select Case p.SessionID
                    Case 2
                        ReplyText = "No data"
                    Case 1
                        ReplyText = "No space"
                    Case 4
                        ReplyText = "Data existed"
                    Case Else
                        ReplyText = "I/O error: " & p.SessionID
                End Select
                Throw New ZTermCommException(ZTermCommException.ErrorEnum.Reply_Error, ReplyText)
            End If
        End If
    End Sub

    ''' <summary>Reads the points assigned to the fingerprint template, that typically depend on 
    ''' the size of the template</summary>
    ''' <param name="Template">Fingerprint template</param>
    ''' <returns>The number of points in the range 0..65535</returns>
    Public Function TestFingerprint(ByVal Template As Byte()) As UInt16
        Dim p As ZPacket

        CheckConnected(True, True)
        ' No expected reply command is given, so any reply is accepted. 5000 ms is added to
        ' the base timeout.
        p = SendAndWaitReply(ZPacket.CommandEnum.TestFingerTemplate, Template, 5000)
        ' An empty reply counts as 0 points; otherwise the first two bytes are read as a
        ' UInt16.
        If p.Data Is Nothing OrElse p.Data.Length = 0 Then
            Return 0
        Else
            Return BitConverter.ToUInt16(p.Data, 0)
        End If
    End Function

    ''' <summary>Downloads all fingerprint templates stored in terminal</summary>
    ''' <returns>List of FingerprintTemplates</returns>
    Public Function ReadFingerprints() As FingerprintsList
        ' Never reassigned; it only supplies the command reported in the download events.
        Static CommandRAM As CommandEnum = CommandEnum.ReadDB

        Dim FingerData As Byte() = Nothing
        Dim FingerprintTemplates As FingerprintInfo() = Nothing
        Dim Crono As New Stopwatch
        Dim DataDownloadEnded As Boolean = False

        CheckConnected(True, True)

        Try
            ' Disable device, the next command cannot be stopped 
            Me.DisableDevice(0)

            Crono.Start()

            ' The one-byte argument is the data block code, as passed to ReadDB.
            FingerData = Me.ReadData(CommandRAM, New Byte() {2})

            If FingerData IsNot Nothing Then
                FingerprintTemplates = Me.ParseFingerprintTemplates(FingerData)
            End If

            Crono.Stop()

            Dim e As New DataDownloadEndEventArgs( _
                CommandRAM, _
                True, _
                If(FingerprintTemplates Is Nothing, 0, FingerprintTemplates.Length), _
                If(FingerData Is Nothing, 0, FingerData.Length), _
                Crono.Elapsed, _
                FingerData, _
                FingerprintTemplates)
            Me.OnDataDownloadEnd(e)
            ' Set right after the success event, so the catch below reports a failure only
            ' when no end event has been raised yet.
            DataDownloadEnded = True

            ' Initialize internal FingerprintsList object
            pFingerprints = New FingerprintsList
            If FingerprintTemplates IsNot Nothing Then pFingerprints.AddRange(FingerprintTemplates)

            Return pFingerprints

        Catch ex As Exception
            If Not DataDownloadEnded Then
                Dim e As New DataDownloadEndEventArgs(CommandRAM, False, _
                    If(FingerprintTemplates Is Nothing, 0, FingerprintTemplates.Length), _
                    If(FingerData Is Nothing, 0, FingerData.Length), _
                    Crono.Elapsed, _
                    FingerData, FingerprintTemplates)
                Me.OnDataDownloadEnd(e)
            End If
            ' Communication errors pass through as they are. Any other exception is wrapped as
            ' Reply_Error, with the original kept as the inner exception.
            If ex.GetType Is GetType(ZTermCommException) Then
                Throw ex
            Else
                Throw New ZTermCommException(ZTermCommException.ErrorEnum.Reply_Error, _
                    "Errore lettura impronte digitali:" & ex.Message, ex)
            End If

        Finally
            ' Not check return value on purpose
            Try
                ' FreeData is sent even after a failed download, and its reply is not checked.
                ' The inner Finally re-enables the device even when FreeData itself throws,
                ' keeping the order: free first, then enable.
                Me.SendAndWaitReply(ZPacket.CommandEnum.FreeData, Nothing, Nothing, ZPacket.CommandEnum.Reply_OK)
            Finally
                ' Reenable device
                Me.EnableDevice()
            End Try
        End Try
    End Function

#End Region

#Region "Attendance log"

    ''' <summary>Returns all the attendance records stored in terminal</summary>
    ''' <returns>A list of attendance records</returns>
    ''' <remarks>Terminal command set: ReadAttendanceLog</remarks>
    Public Overridable Function ReadAttendanceLog(ByVal DeleteDataFromDevice As Boolean) As AttendanceRecord()
        Dim AttData As Byte() = Nothing
        Dim AttendanceRecords As AttendanceRecord() = Nothing
        Dim Crono As New Stopwatch
        Dim DataDownloadEnded As Boolean = False
        ' Starts as an empty array rather than Nothing, so the check below still works when no
        ' data arrived.
        Dim RetryWrongAttendanceReading As ZTermWrongAttendanceRecord() = New ZTermWrongAttendanceRecord() {}

        CheckConnected(True, True)                  ' Throws Exception if not able to connect

        Try
            ' Disable device, the next command cannot be stopped 
            Me.DisableDevice(0)

            Crono.Start()
            AttData = Me.ReadData(ZPacket.CommandEnum.ReadAttendanceLog, Nothing)
            If AttData IsNot Nothing Then

                AttendanceRecords = ParseAttLogPermissive(AttData, Me.AttendanceLogFormat, RetryWrongAttendanceReading)
                If Me.AttendanceLogFormat = AttendanceLogFormat.ExtraSmall Then
                    ' These records hold only the user's index on the terminal
                    For Each R In AttendanceRecords
                        Dim U As UserInfo = Me.Users.ItemByIndex(R.UserCodeOld)
                        If U IsNot Nothing Then R.UserCode = U.Code
                    Next
                End If

            End If
            If RetryWrongAttendanceReading IsNot Nothing AndAlso RetryWrongAttendanceReading.Length > 0 Then
                Me.WrongAttendanceRecords.AddRange(RetryWrongAttendanceReading)
            End If
            Crono.Stop()

            Dim e As New DataDownloadEndEventArgs(ZPacket.CommandEnum.ReadAttendanceLog, True, _
                If(AttendanceRecords Is Nothing, 0, AttendanceRecords.Length), _
                If(AttData Is Nothing, 0, AttData.Length), _
                Crono.Elapsed, AttData, AttendanceRecords)
            Me.OnDataDownloadEnd(e)
            ' Marks that the success event has been raised. A failure in the clear command
            ' below then does not raise a second, failed event.
            DataDownloadEnded = True
            ' The event is raised before the log is cleared so subscribers can store the
            ' records first. Setting Cancel in a handler keeps the records on the terminal
            ' even when DeleteDataFromDevice is True.
            If Not e.Cancel Then
                If DeleteDataFromDevice Then
                    Me.SendAndWaitReply(ZPacket.CommandEnum.ClearAttendanceLog, Nothing, Nothing, ZPacket.CommandEnum.Reply_OK)
                End If
            End If

            Return AttendanceRecords

        Catch ex As Exception
            If Not DataDownloadEnded Then
                Dim e As New DataDownloadEndEventArgs(ZPacket.CommandEnum.ReadAttendanceLog, False, _
                    If(AttendanceRecords Is Nothing, 0, AttendanceRecords.Length), _
                    If(AttData Is Nothing, 0, AttData.Length), _
                    Crono.Elapsed, AttData, AttendanceRecords)
                Me.OnDataDownloadEnd(e)
            End If
            ' A plain Throw keeps the original exception and stack trace; nothing is wrapped
            ' here.
            Throw

        Finally
            Try
                Me.SendAndWaitReply(ZPacket.CommandEnum.FreeData, Nothing, Nothing, ZPacket.CommandEnum.Reply_OK)
            Finally
                Me.EnableDevice()
            End Try
        End Try

    End Function

#End Region

#Region "Events management"

    Public Overridable Sub UnregisterEvents()
        ' All flags False sends 0, which registers no events, and then calls
        ' OnRegisterEvents(False).
        Me.RegisterEvents( _
            False, False, False, False, False, False, False, False, False)
    End Sub

    Public Overridable Sub RegisterEvents()
        CheckConnected(True, True)
        ' 4294967295UL is a ULong, so the payload is 8 bytes: 0xFF in bytes 0..3 and zeros in
        ' bytes 4..7. All 32 event bits are set, including 64, which no parameter of the other
        ' overload sets.
        Me.SendAndWaitOKReply(CommandEnum.RegEvent, BitConverter.GetBytes(4294967295UL))
        OnRegisterEvents(True)
    End Sub

    ''' <summary>Register events to be monitored by PC</summary>
    ''' <remarks>Terminal command set: RegEvent</remarks>
    Public Overridable Sub RegisterEvents( _
        ByVal Attendance As Boolean, _
        ByVal FingerPress As Boolean, _
        ByVal EnrollUser As Boolean, _
        ByVal EnrollFinger As Boolean, _
        ByVal ButtonPress As Boolean, _
        ByVal Unlock As Boolean, _
        ByVal VerifyFingerprint As Boolean, _
        ByVal CaptureFingerprint As Boolean, _
        ByVal AlarmSignal As Boolean _
        )

        Dim EventFlags As UInt32 = 0
        Dim EventFlagsBuf As Byte()

        CheckConnected(True, True)
        ' The flag bits are 1, 2, 4, 8, 16, 32, then 128, 256 and 512; bit 64 is never set
        ' here. For example, Attendance plus Unlock gives 33, sent as 4 bytes.
        If Attendance Then EventFlags = EventFlags Or 1
        If FingerPress Then EventFlags = EventFlags Or 2
        If EnrollUser Then EventFlags = EventFlags Or 4
        If EnrollFinger Then EventFlags = EventFlags Or 8
        If ButtonPress Then EventFlags = EventFlags Or 16
        If Unlock Then EventFlags = EventFlags Or 32
        If VerifyFingerprint Then EventFlags = EventFlags Or 128
        If CaptureFingerprint Then EventFlags = EventFlags Or 256
        If AlarmSignal Then EventFlags = EventFlags Or 512

        EventFlagsBuf = BitConverter.GetBytes(EventFlags)
        Me.SendAndWaitOKReply(CommandEnum.RegEvent, EventFlagsBuf)
        ' True when at least one event was requested. UnregisterEvents passes all False, so
        ' this gets False.
        OnRegisterEvents(Attendance Or FingerPress Or EnrollUser Or EnrollFinger Or ButtonPress Or Unlock Or VerifyFingerprint Or CaptureFingerprint Or AlarmSignal)
    End Sub

#End Region

#Region "Special functions"

    ''' <summary>Clear device data</summary>
    ''' <param name="DataToClear">Data groups to clear, must be one of the constants 
    ''' documented with the CommandID.ClearData command</param>
    ' Command set: ClearData, ClearAdmin, ClearAttendanceLog
    Public Sub ClearData(Optional ByVal DataToClear As ClearDataEnum = ClearDataEnum.All)
        Dim DataByte As Byte() = Nothing

        CheckConnected(True, True)
        ' A zero value sends ClearData with no data; any other value goes as a single byte.
        If DataToClear <> 0 Then
            ReDim DataByte(0)
            DataByte(0) = DataToClear
        End If
        SendAndWaitOKReply(CommandEnum.ClearData, DataByte, , 3000)

        ' Clear usertable or fingerprints data
        Select Case DataToClear
            ' Clearing users also empties the cached fingerprints. Other groups, such as
            ' workcodes, leave both caches alone.
            Case ClearDataEnum.All, ClearDataEnum.Users, ClearDataEnum.OldUsers
                If pUsers IsNot Nothing AndAlso pUsers.Count > 0 Then pUsers.Clear()
                If pFingerprints IsNot Nothing AndAlso pFingerprints.Count > 0 Then pFingerprints.Clear()

            Case ClearDataEnum.FingerTemplates
                If pFingerprints IsNot Nothing AndAlso pFingerprints.Count > 0 Then pFingerprints.Clear()

        End Select
    End Sub

    ' Command set: ClearAdmin
    Public Sub ClearAdministrators()
        Dim u As UserInfo

        CheckConnected(True, True)
        SendAndWaitOKReply(CommandEnum.ClearAdmin, Nothing, True, 2000)

        ' Clear adm from inner Users table
        If Me.pUsers IsNot Nothing AndAlso Me.pUsers.Count > 0 Then
            ' Mirrors ClearAdmin in the cache: every cached user is demoted to
            ' UserPrivileges.User.
            For Each u In Me.pUsers
                u.Privilege = UserPrivileges.User
            Next
        End If
    End Sub

    ''' <summary>Clear attendance records </summary>
    ''' <remarks>Terminal command set: ClearAttendanceLog</remarks>
    Public Sub ClearAttendanceRecords()
        CheckConnected(True, True)
        Me.SendAndWaitOKReply(CommandEnum.ClearAttendanceLog)
    End Sub

#End Region

#Region "Low level communication"

    ''' <summary>Sends a Packet</summary>
    ''' <param name="Command">ZDC command to send (short)</param>
    ''' <param name="Data">Data</param>
    ''' <returns>Reply to the packet</returns>
    ''' <remarks>This function implements also a retry scheme: in case 
    ''' of communication error (e.g. reply timeout,...) an exception is 
    ''' thrown but multiple attempts are done if property 
    ''' ZTerm.Retries is greater than one</remarks>
    Protected Function Send(ByVal Command As ZPacket.CommandEnum, Optional ByVal Data As Byte() = Nothing) As ZPacket
        ' Every call builds a new packet with the current pSessionID and a reply ID taken from
        ' NewReplyID.
        Return Me.Send(New ZPacket(Command, pSessionID, NewReplyID, Data, Nothing, ZPacket.ProtocolEnum.UDP))
    End Function

    ''' <summary>Send a Packet to the device and returns the associated reply</summary>
    ''' <param name="Command">ZDC command to send (short or integer)</param>
    ''' <param name="Data">Data</param>
    ''' <param name="ReplyCommandExpected">Expected reply command (UInt, short or integer), if 
    ''' result is different throw exception. NoCommand means don't check result command</param>
    ''' <returns>Reply to the packet</returns>
    ''' <remarks>This function implements a retry scheme: in case of timeout waiting for reply, multiple attempts 
    ''' are done according with the Retries property</remarks>
    Protected Function SendAndWaitReply( _
        ByVal Command As ZPacket.CommandEnum, _
        Optional ByVal Data As Byte() = Nothing, _
        Optional ByVal AddTimeoutMSec As Integer = Nothing, _
        Optional ByVal ReplyCommandExpected As CommandEnum = CommandEnum.NoCommand, _
        Optional ByVal OtherReplyExpected As CommandEnum = CommandEnum.NoCommand) As ZPacket
        Dim Pkt As ZPacket = Nothing
        Dim Tries As Integer = 0

        ' Only reply timeouts are retried here. Every attempt goes through Send, which builds
        ' a new packet with a ReplyID from NewReplyID, so a late answer to an earlier attempt
        ' is skipped by WaitReply as a lower ReplyID. Any other ZTermCommException propagates
        ' at once. After pRetries timeouts the function returns Nothing instead of throwing,
        ' so callers must handle a Nothing reply. With pRetries of zero or less nothing is
        ' sent and Nothing is returned.
        Do While Tries < Me.pRetries
            Try
                ' Write packet
                Pkt = Me.Send(Command, Data)

                ' Read reply
                If ReplyCommandExpected = CommandEnum.NoCommand AndAlso OtherReplyExpected = CommandEnum.NoCommand Then
                    Pkt = Me.WaitReply(Nothing, Pkt.ReplyID, AddTimeoutMSec)
                Else
                    Pkt = Me.WaitReply(Nothing, Pkt.ReplyID, AddTimeoutMSec, ReplyCommandExpected, OtherReplyExpected)
                End If
            Catch ex As ZTermCommException
                If ex.ErrorID = ZTermCommException.ErrorEnum.Reply_Timeout Then
                    Pkt = Nothing
                    Tries += 1
                Else
                    Throw
                End If
                Continue Do
            End Try
            Exit Do
        Loop

        Return Pkt
    End Function

    ''' <summary>Writes a command the terminal and wait a response whose 
    ''' command is ReplyOK</summary>
    Protected Function SendAndWaitOKReply( _
        ByVal Command As ZPacket.CommandEnum, _
        Optional ByVal Data As Byte() = Nothing, _
        Optional ByVal ThrowException As Boolean = True, _
        Optional ByVal AddTimeoutMSec As Integer = Nothing _
        ) As ZPacket
        Dim Pkt As ZPacket = Nothing
        Dim Tries As Integer = 0

        ' Uses the same retry rule as SendAndWaitReply, but both Reply_OK and Reply_Error
        ' count as answers. With ThrowException an error reply becomes a Reply_Error
        ' exception, and that exception is not retried. With ThrowException False the error
        ' reply is returned for the caller to inspect.
        Do While Tries < Me.pRetries
            Try
                ' Scrive il comando al tme
                Pkt = Me.Send(Command, Data)

                ' Attende risposta dal tme
                Pkt = Me.WaitReply(Nothing, Pkt.ReplyID, AddTimeoutMSec, CommandEnum.Reply_OK, CommandEnum.Reply_Error)

                ' Analisi risposta terminale
                If ThrowException Then
                    If Pkt Is Nothing Then
                        Throw New ZTermCommException(ZTermCommException.ErrorEnum.Reply_Timeout)
                    ElseIf Pkt.Command = CommandEnum.Reply_Error Then
                        Throw New ZTermCommException(ZTermCommException.ErrorEnum.Reply_Error)
                    End If
                End If
            Catch ex As ZTermCommException
                If ex.ErrorID = ZTermCommException.ErrorEnum.Reply_Timeout Then
                    Tries += 1
                Else
                    Throw
                End If
                Continue Do
            End Try
            Exit Do
        Loop

        ' Tries only reaches the limit when every attempt timed out, and then this throws if
        ' ThrowException is set.
        If ThrowException AndAlso Tries >= Me.pRetries Then
            Throw New ZTermCommException(ZTermCommException.ErrorEnum.Reply_Timeout)
        End If

        Return Pkt
    End Function

    ''' <summary>Sends a Packet to the device and returns the associated reply</summary>
    ''' <param name="Packet">ZDC command to send (UInt, short or integer)</param>
    ''' <returns>Reply to the packet</returns>
    ''' <remarks>This function is invoked by Send and SendData public functions</remarks>
    Protected Function Send(ByVal Packet As ZPacket) As ZPacket

        ' Logged after OnSend returns. Callers take the ReplyID to wait for from the packet
        ' returned here.
        Send = Me.OnSend(Packet)
        If LogActive Then AddLog(LogType.TX, Packet.ToString)

    End Function

    ''' <summary>First, invokes abstract device version to connect</summary>
    ''' <returns>Return value from OnCommonnect override</returns>
    ''' <remarks>This procedure MUST be used by descendent classes override to connect messages</remarks>
    Protected Function CommConnect() As Boolean
        CommConnect = OnCommConnect()
        If LogActive Then AddLog(LogType.INFO, "Connect = " & CommConnect)
    End Function

    ''' <summary>Last common proc to disconnect device</summary>
    ''' <returns>Boolean indicating if correctly disconnected</returns>
    ''' <remarks>This procedure MUST be used by descendent classes override to disconnect messages</remarks>
    Protected Function CommDisconnect() As Boolean
        CommDisconnect = OnCommDisconnect()
        If LogActive Then AddLog(LogType.INFO, "Disconnect = " & CommDisconnect)
    End Function

    ' Waits reply to connect command
    ' Can manage PIN protected terminals: if Pin setting is not a special value (<=0), and terminal not 
    ' answers with unauth to connect or auht command, the PIN is automatically provided
    ' If the action is fine a True value is returned
    Protected Function WaitConnectReply(ByVal ReplyID As UInt16, Optional ByVal Pin As Integer = Nothing) As ConnectResult
        ' This is an absolute deadline. The remaining time is recomputed on every pass, so
        ' packets with other ReplyIDs do not stretch the total wait beyond pTimeoutMSec.
        Dim StartTime As DateTime = Now.AddMilliseconds(pTimeoutMSec)
        Dim Packets As ZPacket() = Nothing

        ' Zero means no PIN was given, so a PIN stored by an earlier connect or PinRequest
        ' stays in use.
        If Pin <> Nothing Then pPin = Pin

        Do While Me.PacketsBuf.WaitAndDequeue(1, Packets, CInt(StartTime.Subtract(Now).TotalMilliseconds), Me.pSynchroForm IsNot Nothing)
            For Each ReplyPacket As ZPacket In Packets
                If ReplyPacket.ReplyID = ReplyID Then
                    ' Yes it's the reply, save Session ID
                    pSessionID = ReplyPacket.SessionID

                    Select Case ReplyPacket.Command
                        Case CommandEnum.Reply_OK
                            ' Connection succesful
                            Return ConnectResult.Connected

                        Case CommandEnum.Reply_Unauthorized
                            ' PIN requested
                            ReplyPacket = Me.SendAndWaitReply(CommandEnum.Auth, MakeKey(ReplyPacket.SessionID, pPin))
                            If ReplyPacket Is Nothing Then Return ConnectResult.Failed
                            If ReplyPacket.Command = CommandEnum.Reply_OK Then
                                If pPin = Nothing Then pNewProtocol = True
                                Return ConnectResult.Connected
                            Else
                                ' The stored PIN was refused, so the host is asked once
                                ' through PinRequest. Zero or a negative value means no PIN
                                ' was offered, and the result is Unauthorized.
                                Dim e As New PinRequestEventArgs
                                If LogActive Then AddLog(LogType.INFO, "Connect: terminale protetto ma PIN specificato non corretto. Viene ora chiesto tramite evento.")
                                Me.OnPinRequest(e)
                                If e.Pin <= Nothing Then
                                    If LogActive Then AddLog(LogType.INFO, "Connect: terminale protetto ma PIN non specificato. Result = Unauthorized")
                                    Return ConnectResult.Unauthorized
                                Else
                                    ' Kept in pPin, so later connects reuse it without raising
                                    ' PinRequest again.
                                    pPin = e.Pin

                                    ReplyPacket = Me.SendAndWaitReply(CommandEnum.Auth, MakeKey(ReplyPacket.SessionID, pPin))
                                    If ReplyPacket Is Nothing Then Return ConnectResult.Failed
                                    If ReplyPacket.Command = CommandEnum.Reply_OK Then
                                        Return ConnectResult.Connected
                                    Else
                                        If LogActive Then AddLog(LogType.INFO, "Connect: terminale protetto ma PIN specificato non corretto. Result = Unauthorized")
                                        Return ConnectResult.Unauthorized
                                    End If
                                End If
                            End If

                        Case Else
                            If LogActive Then AddLog(LogType.INFO, "Connect: terminale ha risposto in modo imprevisto. Result = Error")
                            Return ConnectResult.Error

                    End Select

                Else
                    ' A reply to some other request is dropped, and waiting continues until
                    ' the deadline.
                    If LogActive Then AddLog(LogType.INFO, _
                        String.Format("Ricevuto pacchetto con ReplyID diverso da quello atteso. E' stato scartato. Segue dump pacchetto.{0}{1}", vbCrLf, ReplyPacket.ToString))
                End If
            Next
        Loop

        If LogActive Then AddLog(LogType.INFO, String.Format("Connect: terminale non ha risposto alla richiesta di connessione in {0:N0} mSec. Result = Failed", pTimeoutMSec))
        ' Failed means no matching reply arrived before the deadline. It differs from Error
        ' (the terminal answered with an unexpected command) and Unauthorized (the PIN was
        ' refused).
        Return ConnectResult.Failed
    End Function

    ''' <summary>Waits for a reply sending back a timeout exception if 
    ''' reply doesn't match given SessionID and ReplyID</summary>
    ''' <param name="SessionID">Expected SessionID, to ignore skip it passing a negative value</param>
    ''' <param name="ReplyID">Reply ID to wait</param>
    ''' <param name="AddTimeoutMSec">Additional timeout to wait for the reply in mSeconds</param>
    ''' <returns>Reply packet with SessionID and ReplyID</returns>
    ''' <remarks>Caller program must deal with timeout errors</remarks>
    Protected Function WaitReply( _
        ByVal SessionID As UInt16, _
        ByVal ReplyID As UInt16, _
        ByVal AddTimeoutMSec As Integer) As ZPacket
        Dim Timeout As Integer = pTimeoutMSec + AddTimeoutMSec
        Dim Pkt As ZPacket = Nothing
        Dim PktCount As Integer = 0

        ' Timeout is passed unchanged to every dequeue. Each skipped stale packet therefore
        ' starts a new full wait instead of shortening the remaining one.
        Do While Me.PacketsBuf.WaitAndDequeueSingle(Pkt, Timeout, Me.pSynchroForm IsNot Nothing)

            PktCount += 1
            ' A ReplyID lower than the awaited one is treated as a late reply to an earlier
            ' command and skipped. A higher one means the exchange is out of step and raises
            ' Reply_SynchroError, which the senders do not retry.
            If Pkt.ReplyID >= ReplyID Then
                ' Package found or missed (also missing terminal ID, it's wrong too so don't 
                ' check it in test below is intentional)

                If ReplyID < 0 OrElse Pkt.ReplyID = ReplyID Then
                    Return Pkt
                Else
                    ' ### Synchro error
                    If LogActive Then AddLog(LogType.INFO, String.Format( _
                        "WaitReply(SessionID:=0x{0:X}, ReplyID:=0x{1:X}, AddTimeout:={2} mSec [TotalTimeout={3} mSec]) Throw ZTermCommException: Reply_SynchroError", _
                        SessionID, ReplyID, AddTimeoutMSec, Timeout))
                    Throw New ZTermCommException(ZTermCommException.ErrorEnum.Reply_SynchroError)
                End If
            Else
                ' Packet REPLY ID lower than expected, this means it's an old stray reply
                ' Discards packet and do not increment packet count
                If LogActive Then AddLog(LogType.INFO, String.Format("Ricevuto pacchetto con ReplyID < di quello atteso. E' stato scartato. Segue dump pacchetto.{0}{1}", vbCrLf, Pkt.ToString))

                ' Next attempt
            End If
        Loop
        If LogActive Then
            AddLog(LogType.INFO, String.Format( _
                "WaitReply(SessionID:=0x{0:X}, ReplyID:=0x{1:X}, AddTimeout:={2} mSec [TotalTimeout={3} mSec]) Ricevuti {4} pacchetti. Throw ZTermCommException: Reply_Timeout", _
                SessionID, ReplyID, AddTimeoutMSec, Timeout, PktCount))
        End If
        Throw New ZTermCommException(ZTermCommException.ErrorEnum.Reply_Timeout)

    End Function

    ''' <summary>Waits for a reply sending back a timeout exception if 
    ''' reply times out or command is different from the expected reply</summary>
    ''' <param name="SessionID">Expected SessionID, to ignore skip it passing a negative value</param>
    ''' <param name="ReplyID">Last sent CommandID in the channel</param>
    ''' <param name="AddTimeoutMSec">Additional timeout to wait for the reply in mSeconds</param>
    ''' <returns>Reply packet with SessionID and ReplyID</returns>
    ''' <remarks>Caller program must deal with timeout errors</remarks>
    Protected Function WaitReply( _
        ByVal SessionID As UInt16, _
        ByVal ReplyID As UInt16, _
        ByVal AddTimeoutMSec As Integer, _
        ByVal ReplyCommandExpected As CommandEnum, _
        Optional ByVal OtherReplyExpected As CommandEnum = CommandEnum.NoCommand _
        ) As ZPacket
        Dim Pkt As ZPacket

        Pkt = Me.WaitReply(SessionID, ReplyID, AddTimeoutMSec)

        If Pkt.Command = ReplyCommandExpected _
        OrElse Pkt.Command = OtherReplyExpected _
        OrElse ReplyCommandExpected = CommandEnum.NoCommand AndAlso OtherReplyExpected = CommandEnum.NoCommand Then
            ' Command is the one expected
            Return Pkt
        Else
            ' The reply is not the one expected
            ' Throw an exception and cross fingers 
            If LogActive Then AddLog(LogType.INFO, String.Format( _
                "WaitReply(SessionID:=0x{0:X}, ReplyID:=0x{1:X}, AddTimeoutMSec:={2}, Reply1:={3}, Reply2:={4}) Throw ZTermCommException: NonExpectedReply", _
                SessionID, ReplyID, AddTimeoutMSec, ReplyCommandExpected.ToString, OtherReplyExpected.ToString))
            Throw New ZTermCommException(ZTermCommException.ErrorEnum.NonExpectedReply, Pkt.ToString)
        End If
    End Function

    ''' <summary>Invoked whenever a packet is received</summary>
    ''' <param name="Packet">Packet received</param>
    ''' <remarks>This routine is typically invoked by a thread dedicated to reception</remarks>
    Protected Sub OnReceive(ByVal Packet As ZPacket)
        If LogActive Then AddLog(LogType.RX, Packet.ToString)

        ' Real-time events never enter PacketsBuf, so they cannot be mistaken for command
        ' replies. The event type travels in the SessionID field.
        If Packet.Command <> CommandEnum.RegEvent Then
            ' This packet is not a real time event, something is waiting for it
            PacketsBuf.Enqueue(Packet)
        Else
            ' *** R/T Event received
            Select Case CType(Packet.SessionID, ZPacket.RealTimeEventEnum)
                Case ZPacket.RealTimeEventEnum.Attendance
                    OnRTAttendance(Packet)
                Case ZPacket.RealTimeEventEnum.FingerPress
                    OnRTFingerPress(Packet)
                Case ZPacket.RealTimeEventEnum.EnrollUser
                    OnRTEnrollUser(Packet)
                Case ZPacket.RealTimeEventEnum.EnrollFinger
                    OnRTEnrollFinger(Packet)
                Case ZPacket.RealTimeEventEnum.KeyPress
                    OnRTKeyPress(Packet)
                Case ZPacket.RealTimeEventEnum.Unlock
                    OnRTUnlock(Packet)
                Case ZPacket.RealTimeEventEnum.VerifyUser
                    OnRTVerifyUser(Packet)
                Case ZPacket.RealTimeEventEnum.CaptureFingerprint
                    OnRTCaptureFinger(Packet)
                Case ZPacket.RealTimeEventEnum.Alarm
                    OnRTAlarm(Packet)
                Case ZPacket.RealTimeEventEnum.RFIDRead
                    OnRTRFIDRead(Packet)
                Case Else
                    OnRTUnknownEvent(Packet)
            End Select
            ' Each event is acknowledged with Reply_OK and ReplyID 0 only after its handler
            ' returns. A slow handler therefore delays the acknowledgement to the terminal.
            Me.Send(New ZPacket(CommandEnum.Reply_OK, pSessionID, 0, Nothing, Nothing, ZPacket.ProtocolEnum.UDP))
        End If
    End Sub

    'IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Disconnect runs before PacketsBuf is disposed. The "Disposing..." entry is written
        ' before logging is turned off.
        If Not Me.disposedValue Then
            If disposing Then
                AddLog(LogType.INFO, "Disposing...")
                If Me.Connected Then Me.Disconnect(False)
                Me.IsLogActive = False
                Me.PacketsBuf.Dispose()
            End If
        End If
        ' Set even when disposing is False; later calls then do nothing.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region

#Region "ICloneable Support"
    ''' <summary>Creates a new instance of the object, only 
    ''' copying preserving members</summary>
    ''' <returns>The cloned object cast to Object type</returns>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.OnClone()
    End Function

#End Region

#Region "Retro Compatibility"

    ''' <summary>Reads an arbitrary data block from terminal</summary>
    ''' <param name="DB">Code for the requested data block</param>
    ''' <returns>Bytes of the read datablock</returns>
    ''' <remarks>When error occurs close connection and throws exception. This is unwanted 
    ''' in interactive situations where it should be possible to cancel the operation 
    ''' without forcing disconnection</remarks>
    Public Function ReadDB(ByVal DB As Byte) As Byte()
        Dim c As ZPacket.CommandEnum = CommandEnum.ReadDB

        Try
            ' Disable device, the next command cannot be interrupted
            Me.DisableDevice(0)
            ' EnableDevice in the Finally runs even if ReadData throws, and the exception
            ' still reaches the caller.
            Return Me.ReadData(c, New Byte() {DB})

        Finally
            Me.EnableDevice()
        End Try
    End Function

#End Region

#Region "Work Code"
    ''' <summary>Delete all workcodes</summary>
    Public Sub ClearWorkcodes()
        ' Clearing workcodes touches neither the user cache nor the fingerprint cache.
        Me.ClearData(ClearDataEnum.Workcode)
    End Sub

    ''' <summary>Writes a new work code with a code and a description</summary>
    ''' <param name="Code">Work code number in range 1..65535</param>
    ''' <param name="Description">Description string</param>
    ''' <remarks>This command adds a workcode to the list and is defined to 
    ''' replace the old one with the same code if any.</remarks>
    Public Sub WriteWorkCode(ByVal Code As Int32, ByVal Description As String)
        Me.WriteWorkCode(New WorkCodeInfo(Code, Description))
    End Sub

    ''' <summary>Adds a workcode to the workcode list</summary>
    ''' <param name="WorkCode">Workcode structure </param>
    ''' <remarks>This command replaces a workcode with the same 
    ''' code if any already exists</remarks>
    Public Sub WriteWorkCode(ByVal WorkCode As WorkCodeInfo)
        CheckConnected(True, True)
        ' No local workcode list is kept. An error reply from the terminal raises an
        ' exception.
        SendAndWaitOKReply(CommandEnum.WriteWorkcode, WorkCode.GetRawBuf())
    End Sub

    ''' <summary>Deletes a WorkCode</summary>
    ''' <param name="Code">Work code number in range 1..65535</param>
    ''' <remarks>As write workcode replaces the workcode data, this command 
    ''' is also aimed to code replacement</remarks>
    Public Sub DeleteWorkCode(ByVal Code As Int32)
        CheckConnected(True, True)
        SendAndWaitOKReply(CommandEnum.DeleteWorkcode, WorkCodeInfo.GetCodeRawBuf(Code))
    End Sub

#End Region

End Class
