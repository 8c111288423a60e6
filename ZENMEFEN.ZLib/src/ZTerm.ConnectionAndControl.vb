Imports ZENMEFEN.ZLib.ZPacket

Partial Public MustInherit Class ZTerm
    Implements IDisposable, ICloneable

    Public Enum LogType
        NONE
        LOG
        APP
        INFO
        TX
        RX
        ERR
    End Enum

#Region "Connection"

    ''' <summary>Opens the transport and sends Connect; a PIN protected terminal is answered
    ''' with Auth by WaitConnectReply</summary>
    ''' <param name="Pin">PIN to use, 0 keeps the one already set</param>
    ''' <returns>Connected when the terminal accepted the session</returns>
    Public Function Connect(Optional ByVal Pin As Integer = Nothing) As ConnectResult
        Dim Result As ConnectResult

        If pConnected Then Return ConnectResult.Connected
        OnBeforeConnection()
        Try
            pSessionID = 0
            pLastReplyID = 0
            If Not CommConnect() Then
                Result = ConnectResult.SocketError
            Else
                Result = WaitConnectReply(Send(CommandEnum.Connect).ReplyID, Pin)
            End If
        Catch ex As Exception
            AddLog(LogType.ERR, "Connect: " & SHA.ExceptionToString(ex))
            Result = If(TypeOf ex Is Net.Sockets.SocketException, ConnectResult.SocketError, ConnectResult.UnknownError)
        End Try

        pConnected = (Result = ConnectResult.Connected)
        If Not pConnected Then CommDisconnect()
        OnAfterConnection(New ConnectionEventArgs(Result))
        Return Result
    End Function

    ''' <summary>Closes the session</summary>
    ''' <param name="Immediate">True closes the transport without sending Disconnect (e.g. the
    ''' connection is already lost)</param>
    Public Function Disconnect(Optional ByVal Immediate As Boolean = False) As Boolean
        Dim WasConnected As Boolean = pConnected

        If WasConnected Then OnBeforeDisconnection()
        If WasConnected AndAlso Not Immediate Then
            ' One try only: the reply is not needed to close
            Try
                WaitReply(Nothing, Send(CommandEnum.Disconnect).ReplyID, 0)
            Catch ex As Exception
                If LogActive Then AddLog(LogType.INFO, "Disconnect: " & SHA.GetExceptionMessage(ex))
            End Try
        End If
        pConnected = False
        Disconnect = CommDisconnect()
        If WasConnected Then OnAfterDisconnection(New DisconnectionEventArgs(True, Not Immediate))
    End Function

    Public ReadOnly Property Connected As Boolean
        Get
            Return pConnected
        End Get
    End Property

    ''' <summary>Base reply timeout; each command may add its own extra time</summary>
    Public Property TimeoutMSec As Integer
        Get
            Return pTimeoutMSec
        End Get
        Set(ByVal value As Integer)
            pTimeoutMSec = value
        End Set
    End Property

    ''' <summary>Form on whose thread the events are raised</summary>
    Public Overridable Property SynchroForm As Form
        Get
            Return pSynchroForm
        End Get
        Set(ByVal value As Form)
            pSynchroForm = value
        End Set
    End Property

#End Region

#Region "Device control"

    ''' <param name="TimeoutSec">Seconds after which the terminal enables itself, 0 = never</param>
    Public Sub DisableDevice(ByVal TimeoutSec As Integer)
        CheckConnected(True, True)
        SendAndWaitOKReply(CommandEnum.DisableDevice, If(TimeoutSec > 0, BitConverter.GetBytes(TimeoutSec), Nothing))
    End Sub

    Public Sub EnableDevice()
        CheckConnected(True, True)
        SendAndWaitOKReply(CommandEnum.EnableDevice)
    End Sub

    ''' <summary>Restarts the terminal, which drops the connection</summary>
    Public Sub RestartDevice()
        CheckConnected(True, True)
        SendAndWaitOKReply(CommandEnum.Restart)
        Disconnect(True)
    End Sub

    Public Sub PlaySound(ByVal Index As Integer)
        CheckConnected(True, True)
        SendAndWaitOKReply(CommandEnum.PlayVoice, BitConverter.GetBytes(Index))
    End Sub

    ''' <summary>Makes the terminal reload its user data after a change</summary>
    Public Sub RefreshData()
        CheckConnected(True, True)
        SendAndWaitOKReply(CommandEnum.RefreshData)
    End Sub

    ''' <summary>Makes the terminal reload its configuration after a change</summary>
    Public Sub ReloadConfig()
        CheckConnected(True, True)
        SendAndWaitOKReply(CommandEnum.RefreshOption)
    End Sub

    ''' <summary>Firmware version, "Ver x.xx MMM DD YYYY" given as "Ver x.xx YYYY-MM-DD"</summary>
    Public Function GetFirmwareVer() As String
        CheckConnected(True, True)
        Dim Ver As String = GetBinString(SendAndWaitOKReply(CommandEnum.GetFirmwareVer).Data, 0)
        If Ver.IndexOf(Chr(0)) >= 0 Then Ver = Ver.Substring(0, Ver.IndexOf(Chr(0)))
        Try
            Return ConvertFirmwareMonth(Ver)
        Catch ex As ArgumentException
            Return Ver
        End Try
    End Function

    ''' <summary>Reads the counters of the terminal (ReadFreeSpaces): 20 Int32, users at 4,
    ''' records at 8, capacity of users/records at 15/16, free users/records at 18/19</summary>
    Public Function GetMemoryStatus() As DeviceMemoryStatus
        CheckConnected(True, True)
        Dim D() As Byte = SendAndWaitOKReply(CommandEnum.ReadFreeSpaces).Data
        If D Is Nothing OrElse D.Length < 80 Then Throw New ZTermCommException(ZTermCommException.ErrorEnum.UnknownError, "Risposta stato memoria troppo corta")
        pLastStatus.UsersUsed = BitConverter.ToInt32(D, 4 * 4)
        pLastStatus.AttUsed = BitConverter.ToInt32(D, 8 * 4)
        pLastStatus.UsersTotal = BitConverter.ToInt32(D, 15 * 4)
        pLastStatus.AttTotal = BitConverter.ToInt32(D, 16 * 4)
        pLastStatus.UsersFree = BitConverter.ToInt32(D, 18 * 4)
        pLastStatus.AttFree = BitConverter.ToInt32(D, 19 * 4)
        pLastStatusRequested = True
        Return pLastStatus
    End Function

    ''' <summary>Sets the terminal clock (now when DateTime is not given)</summary>
    Public Sub SetDateTime(Optional ByVal DateTime As Date = Nothing)
        CheckConnected(True, True)
        If DateTime = Nothing Then DateTime = Now
        SendAndWaitOKReply(CommandEnum.SetTime, BitConverter.GetBytes(EncodeDateTime(DateTime)))
    End Sub

    ''' <summary>Writes this year's daylight saving transitions of the local time zone</summary>
    Public Sub SetLocalDaylightSavingRules()
        CheckConnected(True, True)
        Dim Rule As TimeZoneInfo.AdjustmentRule = TimeZoneInfo.Local.GetAdjustmentRules().FirstOrDefault(Function(R) R.DaylightDelta <> TimeSpan.Zero AndAlso R.DateStart.Year <= Today.Year AndAlso R.DateEnd.Year >= Today.Year)
        If Rule Is Nothing OrElse Not TimeZoneInfo.Local.SupportsDaylightSavingTime Then
            WriteConfig(ConfigKeyEnum.DaylightSavingTimeOn, "0")
        Else
            Dim DStart As Date = GetTransitionDate(Rule.DaylightTransitionStart), DEnd As Date = GetTransitionDate(Rule.DaylightTransitionEnd)
            WriteConfig(ConfigKeyEnum.DaylightSavingTime, CStr(EncodeDaylightSavingTime(DStart.Month, DStart.Day, DStart.Hour, DStart.Minute)))
            WriteConfig(ConfigKeyEnum.StandardTime, CStr(EncodeDaylightSavingTime(DEnd.Month, DEnd.Day, DEnd.Hour, DEnd.Minute)))
            WriteConfig(ConfigKeyEnum.DaylightSavingTimeOn, "1")
        End If
    End Sub

    Private Shared Function GetTransitionDate(ByVal TT As TimeZoneInfo.TransitionTime) As Date
        If TT.IsFixedDateRule Then Return New Date(Now.Year, TT.Month, TT.Day, TT.TimeOfDay.Hour, TT.TimeOfDay.Minute, 0)
        Return GetThisYearTransitionDateTime(TT)
    End Function

    ''' <summary>Features reported by the terminal's own capability keys (a key with a value
    ''' means the function exists)</summary>
    Public Function GetFeatures() As ModelFeaturesInfo
        Dim F As ModelFeatures = 0
        CheckConnected(True, True)
        If If(ReadConfig(ConfigKeyEnum._LockFunOn), "") <> "" Then F = F Or ModelFeatures.ContactRelay
        If If(ReadConfig(ConfigKeyEnum.VoiceOn), "") <> "" Then F = F Or ModelFeatures.VoiceFeedback
        If Not ReadOption(ConfigKeyEnum._IsOnlyRFMachine) Then F = F Or ModelFeatures.FingerprintSensor
        If ReadOption(ConfigKeyEnum._RFCardOn) Then F = F Or ModelFeatures.RFIDReader
        If Not TypeOf Me Is ZTermSerial Then F = F Or ModelFeatures.Ethernet
        Return New ModelFeaturesInfo(F)
    End Function

#End Region

#Region "Configuration"

    ''' <summary>Reads a configuration key (ReadOption "Key" NUL, answered "Key=Value")</summary>
    ''' <returns>The value, or Nothing when the terminal refuses the key</returns>
    Public Function ReadConfig(ByVal Key As String) As String
        CheckConnected(True, True)
        Key = Key.Trim
        Dim P As ZPacket = SendAndWaitOKReply(CommandEnum.ReadOption, System.Text.Encoding.Default.GetBytes(Key & Chr(0)), False)
        ' After the retries the packet sent comes back: that is a timeout
        If P Is Nothing OrElse (P.Command <> CommandEnum.Reply_OK AndAlso P.Command <> CommandEnum.Reply_Error) Then Throw New ZTermCommException(ZTermCommException.ErrorEnum.Reply_Timeout)
        If P.Command = CommandEnum.Reply_Error Then Return Nothing

        Dim Value As String = GetBinString(P.Data, 0)
        If Value.IndexOf(Chr(0)) >= 0 Then Value = Value.Substring(0, Value.IndexOf(Chr(0)))
        If Value.IndexOf("=") >= 0 Then Value = Value.Substring(Value.IndexOf("=") + 1)
        If Key.ToUpper = "~CUSTDATA" Then Value = ParseRawCustData(Value)
        Return Value
    End Function

    Public Function ReadConfig(ByVal Key As ConfigKeyEnum) As String
        Return ReadConfig(GetConfigKeyName(Key))
    End Function

    Public Function ReadOption(ByVal Key As String) As Boolean
        Return GetConfigBoolValue(If(ReadConfig(Key), ""), Key)
    End Function

    Public Function ReadOption(ByVal Key As ConfigKeyEnum) As Boolean
        Return ReadOption(GetConfigKeyName(Key))
    End Function

    ''' <summary>Value is an Object so that a number is taken as the value, not the key</summary>
    Public Sub WriteConfig(ByVal Key As ConfigKeyEnum, ByVal Value As Object)
        WriteConfig(GetConfigKeyName(Key), If(Value Is Nothing, Nothing, CStr(Value)))
    End Sub

    Public Sub WriteOption(ByVal Key As String, ByVal Value As Boolean)
        WriteConfig(Key, If(Value, "1", "0"))
    End Sub

    Public Sub WriteOption(ByVal Key As ConfigKeyEnum, ByVal Value As Boolean)
        WriteOption(GetConfigKeyName(Key), Value)
    End Sub

    ''' <summary>Keeps a key the terminal refuses (~OEMVendor, ~DeviceName, PWKEY) in the
    ''' identity part of ~CustData</summary>
    Protected Sub WriteProtectedConfig(ByVal Key As String, ByVal Value As String)
        Dim OldCustData As String = CustData(True)
        Select Case Key.ToUpper
            Case "~OEMVENDOR"
                pManufacturer = Value
            Case "~DEVICENAME"
                pDeviceModel = Value
            Case "PWKEY"
                pPWKey = Value
            Case Else
                Throw New ArgumentException("Chiave protetta non gestita: " & Key, "Key")
        End Select
        pPWInfoInCustData = True
        CustData(False) = OldCustData
    End Sub

    ''' <summary>~CustData as written to the terminal: Value, preceded by
    ''' "[PW:Manufacturer|Model|Key]" when the identity is kept there</summary>
    Protected Function GetRawCustData(ByVal Value As String) As String
        If Not pPWInfoInCustData Then Return Value
        Return String.Format("[PW:{0}|{1}|{2}]{3}", pManufacturer, pDeviceModel, pPWKey, Value)
    End Function

    ''' <summary>Inverse of GetRawCustData: takes the identity part out and returns the rest</summary>
    Private Function ParseRawCustData(ByVal Raw As String) As String
        Dim M As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(Raw, "^\[PW:([^|]*)\|([^|]*)\|([^\]]*)\](.*)$", Text.RegularExpressions.RegexOptions.Singleline)
        If Not M.Success Then Return Raw
        pPWInfoInCustData = True
        pManufacturer = M.Groups(1).Value
        pDeviceModel = M.Groups(2).Value
        pPWKey = M.Groups(3).Value
        Return M.Groups(4).Value
    End Function

    Public ReadOnly Property PWKey(Optional ByVal ForceRead As Boolean = False) As String
        Get
            If ForceRead OrElse pPWKey Is Nothing Then
                ' As Manufacturer: a refused key is looked for in the custom data
                Try
                    If Not pPWInfoInCustData Then
                        pPWKey = ReadConfig(ConfigKeyEnum.PWKEY).Trim()
                    Else
                        Dim tmpCustData As String = CustData(ForceRead)
                    End If
                Catch ex As Exception
                    Dim tmpCustData As String = CustData(ForceRead)
                End Try
            End If
            Return pPWKey
        End Get
    End Property

    ''' <summary>Maximum length of a user code (~PIN2Width, 9 when not given)</summary>
    ''' <param name="ForceRead">Reads it again from the terminal</param>
    Public ReadOnly Property UserCodeMaxLength(Optional ByVal ForceRead As Boolean = False) As Integer
        Get
            If (ForceRead OrElse Not UserCodeLengthRequested) AndAlso CheckConnected(False, True) Then
                If Not Integer.TryParse(ReadConfig(ConfigKeyEnum._PIN2Width), pUserCodeLength) OrElse pUserCodeLength <= 0 Then pUserCodeLength = 9
                UserCodeLengthRequested = True
            End If
            Return If(pUserCodeLength > 0, pUserCodeLength, 9)
        End Get
    End Property

#End Region

#Region "Data"

    ''' <summary>Users of the terminal, read on first use</summary>
    Public ReadOnly Property Users As UsersList
        Get
            If pUsers Is Nothing Then ReadUsers()
            Return pUsers
        End Get
    End Property

    ''' <summary>Reads all the work codes (bulk read of the work code table)</summary>
    Public Function GetAllWorkcodes() As WorkCodesList
        Dim Res As New WorkCodesList

        CheckConnected(True, True)
        Try
            DisableDevice(0)
            Dim Buf() As Byte = ReadData(CommandEnum.ReadWorkcode, New Byte() {ClearDataEnum.Workcode})
            If Buf IsNot Nothing Then
                For Pos As Integer = 4 To Buf.Length - WorkCodeInfo.RecordLen Step WorkCodeInfo.RecordLen
                    Res.Add(New WorkCodeInfo(Buf, Pos))
                Next
            End If
            Return Res
        Finally
            Try
                SendAndWaitReply(CommandEnum.FreeData, Nothing, 0, CommandEnum.Reply_OK)
            Finally
                EnableDevice()
            End Try
        End Try
    End Function

    ''' <summary>Reads name, serial number, platform, firmware, manufacturer, model, user code
    ''' length and the given custom values, connecting for the time needed</summary>
    ''' <param name="ForceRead">Reads again the values already known</param>
    ''' <param name="ThrowExceptions">False returns False on errors</param>
    ''' <returns>True when everything was read</returns>
    Public Function ReadAllData(ByVal ForceRead As Boolean, Optional ByVal ThrowExceptions As Boolean = True, Optional ByVal CustomValues As String() = Nothing) As Boolean
        Dim WasConnected As Boolean = pConnected
        Dim Tmp As Object

        Try
            If Not WasConnected Then
                Dim Res As ConnectResult = Connect()
                If Res <> ConnectResult.Connected Then Throw New ZTermCommException(ZTermCommException.ErrorEnum.Not_Connected, Res.ToString)
            End If
            Try
                If ForceRead Then
                    pName = Nothing
                    pSerialNumber = Nothing
                    pPlatform = Nothing
                    pFirmwareVer = Nothing
                End If
                Tmp = Name
                Tmp = SerialNumber
                Tmp = Platform
                Tmp = FirmwareVer
                Tmp = Manufacturer(ForceRead)
                Tmp = DeviceModel(ForceRead)
                Tmp = UserCodeMaxLength(ForceRead)
                If CustomValues IsNot Nothing Then
                    For Each CV As String In CustomValues
                        If ForceRead Then SetCustomValueCache(CV, Nothing)
                        Tmp = CustomValue(CV)
                    Next
                End If
            Finally
                If Not WasConnected Then Disconnect(False)
            End Try
            Return True
        Catch ex As Exception
            If ThrowExceptions Then Throw
            AddLog(LogType.ERR, "ReadAllData: " & SHA.GetExceptionMessage(ex))
            Return False
        End Try
    End Function

    ''' <summary>Sets the cached data without reading the terminal (e.g. from the database)</summary>
    ''' <param name="Overwrite">False sets only the values not known yet; Nothing values are
    ''' always skipped</param>
    ''' <param name="OtherData">"Name = Value" items: UserCodeLength</param>
    Public Sub SetData(ByVal Overwrite As Boolean, ByVal Platform As String, ByVal Manufacturer As String, ByVal Model As String,
                       ByVal FirmwareVer As String, ByVal SerialNumber As String, ByVal Name As String, ByVal DeviceID As String,
                       ByVal ParamArray OtherData() As String)
        SetIfGiven(Overwrite, Platform, pPlatform)
        SetIfGiven(Overwrite, Manufacturer, pManufacturer)
        SetIfGiven(Overwrite, Model, pDeviceModel)
        SetIfGiven(Overwrite, FirmwareVer, pFirmwareVer)
        SetIfGiven(Overwrite, SerialNumber, pSerialNumber)
        SetIfGiven(Overwrite, Name, pName)
        SetIfGiven(Overwrite, DeviceID, pDeviceID)
        For Each Item As String In OtherData
            Dim Pos As Integer = If(Item, "").IndexOf("=")
            If Pos < 0 Then Throw New ArgumentException("Dato non nel formato ""Nome = Valore"": " & Item, "OtherData")
            Select Case Item.Substring(0, Pos).Trim.ToUpper
                Case "USERCODELENGTH"
                    Dim Len As Integer
                    If Integer.TryParse(Item.Substring(Pos + 1).Trim, Len) AndAlso Len > 0 AndAlso (Overwrite OrElse Not UserCodeLengthRequested) Then
                        pUserCodeLength = Len
                        UserCodeLengthRequested = True
                    End If
                Case Else
                    Throw New ArgumentException("Dato non previsto: " & Item, "OtherData")
            End Select
        Next
    End Sub

    Private Shared Sub SetIfGiven(ByVal Overwrite As Boolean, ByVal Value As String, ByRef Field As String)
        If Value IsNot Nothing AndAlso (Overwrite OrElse Field Is Nothing) Then Field = Value
    End Sub

#End Region

End Class
