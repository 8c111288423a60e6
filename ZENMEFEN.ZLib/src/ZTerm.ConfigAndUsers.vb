' Reads and writes terminal configuration keys and downloads the terminal's user list. WriteConfig
' sends each key as "Key=Value" plus a NUL byte in a WriteOption command, after checking the key
' against an allowed set. A few vendor keys are mirrored under a second name, or kept locally in
' custom data when the terminal refuses them. DumpConfig reads every ConfigKeyEnum name through
' ReadConfig, and DumpConfigAsString joins the results into lines. The access-contact members keep
' UseNewBell, ~LockFunOn and isSupportAlarmExt consistent, and ReadUsers wraps its download
' between DisableDevice and EnableDevice.
Imports System.IO.Ports
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.ArgumentException
Imports System.Text
Imports ZENMEFEN.ZLib.ZTermCommException.ErrorEnum
Imports System.Math
Imports System.Threading.Thread

Partial Public MustInherit Class ZTerm
    Implements IDisposable, ICloneable

    Public Sub WriteConfig(ByVal Key As String, ByVal Value As String)
        CheckConnected(True, True)

        ' Trimming comes before the emptiness test, so a key of only spaces becomes "" and is
        ' rejected, and the trimmed key is what gets sent; a Nothing key throws
        ' NullReferenceException here.
        Key = Key.Trim
        If Key = "" Then Throw New ArgumentException("Key deve contenere il nome di una chiave da impostare!", "Key")

        '---- CHECK IF WE CAN WRITE TO CONFIG ----
        If Not Key.ToUpper.StartsWith("C_") Then
            ' The test is case-insensitive, and any key starting with "C_" skips it. ~OEMVENDOR,
            ' ~DEVICENAME and PWKEY are not in this list, so writing them needs PrivilegedUser.
            Select Case Key.ToUpper
                Case "TERMNAME", "AUTOSYNCTIME", "AUTOPOWERSUSPEND", "COMKEY", "DAYLIGHTSAVINGTIME", _
                        "GATEIPADDRESS", "IPADDRESS", "NETMASK", "RS232BAUDRATE", "STANDARDTIME", _
                        "TCPPORT", "UDPPORT", "~CUSTDATA", "DAYLIGHTSAVINGTIMEON", _
                        "KEYPADBEEP", "LOCKPWRBUTTON", "MUSTENROLL", "NETWORKON", _
                        "RS232CRC", "RS232FUN", "RS232ON", "RS232STOP", "RS485ON", "VOICEON", "PWNAME", "~ISONLYRFMACHINE", "~RFCARDON", _
                        "ONLYPINCARD", "FINGERSENSITIVITY", "FPSELECT", "VOLUME", "ALARMREREC", "CLOCKTIME", "DTFMT", "EXALARMDELAY", "WIEGANDFMT", "VTHRESHOLD", "~FACEMTHR", "~FACEVTHR", _
                         "~FLASHLED", "~LOCKFUNON", "~ZKFPVERSION", "ENABLECOMMENDBEEP", "ISSUPPORTALARMEXT", "MUST1TO1", "SAVEATTLOG", "USENEWBELL", "~PRINTERFUNON", "~SHOWSECOND", _
                         "~SHOWNAME", "~SHOWSTATE", "~SMS", "~USBDISK", "~USEREXTFMT", "~MUSTCHOICEINOUT", "MODEMENABLE", "MODEMDIALNUMBER", "MODEMUSERNAME", "MODEMPASSWORD", "APN", _
                         "HEARTBEATSERVER", "ICLOCKSVRURL", "WEBSERVERPORT", "WEBSERVERURLMODEL", "WEBSERVERIP", "FREETIME", "IDCARDSTYLE", "DEVICEID", "MUSTCHOICEWORKCODE", _
                         "LOCKON", "DHCP"
                    ' ok, do nothing
                Case Else
                    If Not PrivilegedUser Then
                        Throw New ApplicationException("Non è possibile scrivere la chiave di configurazione """ & Key & """!")
                    End If
            End Select
        End If

        ' The following keys have to be handled separately
        Select Case Key.ToUpper
            ' The key is written under its own name first, and an error reply falls back to
            ' WriteProtectedConfig. Any other communication error is ignored, and the ZENMEFEN copy
            ' below is still written.
            Case "~OEMVENDOR"
                ' The payload is built with the system default encoding and the caller's casing,
                ' e.g. Key "~OEMVendor" and Value "X" give the bytes of "~OEMVendor=X" followed by
                ' a zero byte.
                Dim ov() As Byte = System.Text.Encoding.Default.GetBytes(Key & "=" & Value & Chr(0))
                Try
                    SendAndWaitOKReply(ZPacket.CommandEnum.WriteOption, ov, True, 0)
                Catch ex As ZTermCommException
                    If ex.ErrorID = Reply_Error Then
                        ' Only the fallback receives the key in upper case; the first attempt used
                        ' the casing the caller passed.
                        WriteProtectedConfig(Key.ToUpper, Value)
                    End If
                End Try

                ' Key is reassigned so the second write goes to the ZENMEFEN-prefixed copy. If that
                ' fails, the value is kept locally and marked as held in custom data.
                Key = "PWOEMVendor"
                ov = System.Text.Encoding.Default.GetBytes(Key & "=" & Value & Chr(0))
                Try
                    SendAndWaitOKReply(ZPacket.CommandEnum.WriteOption, ov, True, 0)
                Catch ex As ZTermCommException
                    ' Custom data is captured before the flag and field change, and it is written
                    ' back only once manufacturer, model and key are all non-Nothing. Until then,
                    ' a failed write only updates the local fields.
                    Dim oldCustData As String = CustData(True)
                    pPWInfoInCustData = True
                    pManufacturer = Value
                    If pManufacturer IsNot Nothing AndAlso pDeviceModel IsNot Nothing AndAlso pPWKey IsNot Nothing Then
                        CustData(False) = oldCustData ' Now we can store raw. Since this setting raw, we set raw accordingly
                    End If
                End Try

            ' Same flow as ~OEMVENDOR: the mirrored name is PWDeviceName and the local fallback
            ' field is pDeviceModel.
            Case "~DEVICENAME"
                Dim ov() As Byte = System.Text.Encoding.Default.GetBytes(Key & "=" & Value & Chr(0))
                Try
                    SendAndWaitOKReply(ZPacket.CommandEnum.WriteOption, ov, True, 0)
                Catch ex As ZTermCommException
                    If ex.ErrorID = Reply_Error Then
                        WriteProtectedConfig(Key.ToUpper, Value)
                    End If
                End Try

                Key = "PWDeviceName"
                ov = System.Text.Encoding.Default.GetBytes(Key & "=" & Value & Chr(0))
                Try
                    SendAndWaitOKReply(ZPacket.CommandEnum.WriteOption, ov, True, 0)
                Catch ex As ZTermCommException
                    Dim oldCustData As String = CustData(True)
                    pPWInfoInCustData = True
                    pDeviceModel = Value
                    If pManufacturer IsNot Nothing AndAlso pDeviceModel IsNot Nothing AndAlso pPWKey IsNot Nothing Then
                        CustData(False) = oldCustData ' Now we can store raw. Since this setting raw, we set raw accordingly
                    End If
                End Try

            ' PWKEY has no WriteProtectedConfig fallback. Any ZTermCommException, not only an
            ' error reply, sends the value into pPWKey and custom data.
            Case "PWKEY"
                Dim ov() As Byte = System.Text.Encoding.Default.GetBytes(Key & "=" & Value & Chr(0))
                Try
                    SendAndWaitOKReply(ZPacket.CommandEnum.WriteOption, ov, True, 0)
                Catch ex As ZTermCommException
                    Dim oldCustData As String = CustData(True)
                    pPWInfoInCustData = True
                    pPWKey = Value
                    If pManufacturer IsNot Nothing AndAlso pDeviceModel IsNot Nothing AndAlso pPWKey IsNot Nothing Then
                        CustData(False) = oldCustData ' Now we can store raw. Since this setting raw, we set raw accordingly
                    End If
                End Try

            ' Only the exact, case-sensitive text "[CLEAR]" empties the key, sending "~CUSTDATA="
            ' and a zero byte. Any other value is converted by GetRawCustData first. Unlike the
            ' vendor keys, a failed write here reaches the caller.
            Case "~CUSTDATA"
                Dim ov() As Byte
                If Value <> "[CLEAR]" Then
                    Dim PWInfo As String
                    PWInfo = Manufacturer(False) ' set dummy value anyway so that DeviceInfoInClientData is correctly set
                    PWInfo = DeviceModel(False)
                    PWInfo = PWKey(False)
                    Value = GetRawCustData(Value)
                Else
                    Value = ""
                End If
                ov = System.Text.Encoding.Default.GetBytes(Key & "=" & Value & Chr(0))
                SendAndWaitOKReply(ZPacket.CommandEnum.WriteOption, ov, True, 0)

            Case Else

                ' for normal keys, try to write as usual...
                Dim ov() As Byte = System.Text.Encoding.Default.GetBytes(Key & "=" & Value & Chr(0))
                ' Communication errors for ordinary keys are not caught and reach the caller.
                SendAndWaitOKReply(ZPacket.CommandEnum.WriteOption, ov, True, 0)

        End Select

    End Sub

    ''' <summary>
    ''' Only "1" after trimming gives True; "0", "", "true" or "2" all give False, and a Nothing
    ''' value throws on Trim.
    ''' </summary>
    Protected Friend Shared Function GetConfigBoolValue(ByVal StrValue As String, Optional ByVal ParamName As String = "unknown") As Boolean
        StrValue = StrValue.Trim
        Select Case StrValue
            Case "0"
                Return False
            Case "1"
                Return True
            Case Else
                Return False
        End Select
    End Function

    Public Function DumpConfig() As SortedDictionary(Of String, String)
        Dim allPossibleConfig() As String = [Enum].GetNames(GetType(ConfigKeyEnum))
        Dim cfgName As String = ""
        Dim cfg As New SortedDictionary(Of String, String)
        Dim totOptions As Integer = allPossibleConfig.Length
        Dim currOption As Integer = 0

        CheckConnected(True, True)

        Try
            For Each cfgName In allPossibleConfig
                ' Enum identifiers cannot start with "~", so a leading underscore stands for it,
                ' e.g. "_LockFunOn" is read as "~LockFunOn".
                If cfgName.StartsWith("_") Then cfgName = "~" & cfgName.Substring(1)

                ' Progress is raised before each read with a zero-based index, so with 50 names
                ' the events run from 0 to 49 and none reports 50 of 50.
                OnDumpConfigProgress(New DumpConfigProgressEventArgs(currOption, totOptions, cfgName))
                cfg.Add(cfgName, ReadConfig(cfgName))

                currOption += 1
            Next
            Return cfg

        Catch ex As Exception
            ' cfgName is declared outside the loop, so the wrapped error names the key whose read
            ' or insert failed.
            Throw New ApplicationException("Error dumping config on key """ & cfgName & """", ex)
        End Try
    End Function

    ''' <summary>
    ''' Richiede il valore di tutte le chiavi di configurazione e le mette una dietro l'altra, separate da CRLF.
    ''' </summary>
    ''' <returns>Tutta la configurazione in un'unica stringa</returns>
    Public Function DumpConfigAsString() As String
        Dim sb As New StringBuilder

        CheckConnected(True, True)

        ' SortedDictionary orders keys with the default string comparer, so the text is
        ' alphabetical rather than in enum order. Every line, including the last, ends in CRLF.
        Dim cfg As SortedDictionary(Of String, String) = DumpConfig()
        For Each k As String In cfg.Keys()
            sb.Append(k & "=" & cfg(k))
            sb.Append(Chr(13) & Chr(10))
        Next

        Return sb.ToString
    End Function

    Public Property AccessContactConfig() As AccessContactConfigEnum
        Get
            Try
                ' An ArgumentOutOfRangeException while reading UseNewBell is treated as the
                ' electric-lock setup rather than passed to the caller.
                If ReadOption(ConfigKeyEnum.UseNewBell) Then
                    Return AccessContactConfigEnum.ScheduledBell

                Else
                    Return AccessContactConfigEnum.ElectricLock
                End If
            Catch ex As ArgumentOutOfRangeException
                Return AccessContactConfigEnum.ElectricLock

            End Try

        End Get
        Set(ByVal value As AccessContactConfigEnum)
            Select Case value
                Case AccessContactConfigEnum.ElectricLock
                    ' The setter writes UseNewBell and ~LockFunOn unguarded, so a failure there
                    ' stops the change partway.
                    WriteOption(ConfigKeyEnum.UseNewBell, False)
                    WriteConfig(ConfigKeyEnum._LockFunOn, "15")
                    Try
                        ' Failure to write isSupportAlarmExt is swallowed, so the first two writes
                        ' stand on terminals that reject this key.
                        WriteOption(ConfigKeyEnum.isSupportAlarmExt, False)
                    Catch

                    End Try
                Case AccessContactConfigEnum.ScheduledBell
                    WriteOption(ConfigKeyEnum.UseNewBell, True)
                    WriteConfig(ConfigKeyEnum._LockFunOn, "0")
                    Try
                        WriteOption(ConfigKeyEnum.isSupportAlarmExt, True)
                    Catch

                    End Try
                Case Else
                    Throw New ArgumentException("Access contact config not known: " & value.ToString)
            End Select
        End Set
    End Property

    Public Function CheckAccessContactConfig() As Boolean
        ' An empty UseNewBell reading means the bell setup is the one expected. Otherwise the
        ' current option value is checked against itself, so only ~LockFunOn can fail the check.
        CheckAccessContactConfig = CheckAccessContactConfig(If(ReadConfig(ConfigKeyEnum.UseNewBell.ToString) = "", True, ReadOption(ConfigKeyEnum.UseNewBell)))
    End Function
    Public Function CheckAccessContactConfig(ByVal UseBell As Boolean) As Boolean
        If ReadOption(ConfigKeyEnum.UseNewBell) <> UseBell Then Return False
        ' The expected values match the setter: "0" with the bell and "15" with the lock. The
        ' comparison is an exact string match, so " 15" fails.
        If ReadConfig(ConfigKeyEnum._LockFunOn) <> If(UseBell, "0", "15") Then Return False
        ' if at this point there are no inconsistencies in access contact config keys

        Return True
    End Function

    Public ReadOnly Property MinimumBellDurationSec() As Integer
        Get
            Return 1
        End Get
    End Property
    Public Overridable Function ReadUsers() As UsersList
        Static ReadTypeDesc As ZPacket.CommandEnum = ZPacket.CommandEnum.ReadUsers

        Dim rawDat() As Byte = Nothing
        Dim userList() As UserInfo = Nothing
        Dim sw As New Stopwatch, dataSuccess As Boolean = False

        CheckConnected(True, True)
        Try
            ' The device stays disabled for the whole download; the Finally below re-enables it on
            ' both success and failure.
            DisableDevice(0)
            sw.Start()

            rawDat = ReadData(ReadTypeDesc, New Byte() {5})

            ' A Nothing buffer is not parsed, and the event then reports zero users and zero
            ' bytes.
            If Not (rawDat Is Nothing) Then
                userList = ParseUsersBuf(rawDat)
            End If

            sw.Stop()
            Dim dls As New DataDownloadEndEventArgs(ReadTypeDesc, True, If(userList Is Nothing, 0, userList.Length), If(rawDat Is Nothing, 0, rawDat.Length), sw.Elapsed, rawDat, userList)
            OnDataDownloadEnd(dls)
            ' The flag is set only after the success event, so a later failure, such as building
            ' the list, does not raise a second, failed end event.
            dataSuccess = True

            ' pUsers is replaced on every successful call, even when the terminal returned no
            ' users.
            pUsers = New UsersList(Me)
            If (userList IsNot Nothing) Then pUsers.AddRange(userList)
            Return pUsers

        Catch ex As Exception
            If Not dataSuccess Then
                Dim dls As New DataDownloadEndEventArgs(ReadTypeDesc, False, If(userList Is Nothing, 0, userList.Length), If(rawDat Is Nothing, 0, rawDat.Length), sw.Elapsed, rawDat, userList)
                OnDataDownloadEnd(dls)
            End If
            Throw
        Finally
            ' The nested Finally runs EnableDevice even if FreeData throws. An exception from
            ' FreeData here replaces any exception already being rethrown.
            Try
                ' if connection is down, this could only throw exceptions
                SendAndWaitReply(ZPacket.CommandEnum.FreeData, Nothing, 0, ZPacket.CommandEnum.Reply_OK, ZPacket.CommandEnum.NoCommand)
            Finally
                EnableDevice()
            End Try
        End Try

    End Function

End Class
