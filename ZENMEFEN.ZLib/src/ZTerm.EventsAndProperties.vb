' Turns device packets and connection, download and error notifications into public events, and
' exposes device details as properties that mostly read the device configuration on first use and
' then cache the result. The event-raising On... methods decode any packet bytes they need, then
' either call their ...Ex counterpart, which raises the event, or pass the args to the matching
' marshaller through pSynchroForm so handlers run on the form's thread. The property getters share
' cached fields that stay Nothing, zero or Date.MinValue until read. The matching ...Requested
' properties report whether that read has happened without contacting the device. Shared helpers
' map models to manufacturer strings, record formats and field lengths, and map ConfigKeyEnum
' members to the key names sent to the device.
Partial Public MustInherit Class ZTerm
    Implements ICloneable, IDisposable


#Region " Real Time Events "
    ''' <summary>
    ''' Packet.Data must hold at least four bytes, because BitConverter.ToUInt32 throws on a shorter
    ''' array. The optional fifth byte picks the event: 1 raises RTVerifyFinger with a
    ''' VerifyUserIndexEventArgs. Any other value, or no fifth byte, raises RTVerifyRFID with a
    ''' VerifyUserCodeEventArgs. For example, five bytes ending in 1 go to the finger event, and
    ''' four bytes alone go to the RFID event.
    ''' </summary>
    Protected Sub OnRTVerifyUser(Packet As ZPacket)
        ' BitConverter reads the four bytes in the host's byte order.
        Dim CardData As UInteger = System.BitConverter.ToUInt32(Packet.Data, 0)
        Dim CardType As Byte
        If Packet.Data.Length >= 5 Then
            CardType = Packet.Data(4)
        Else
            CardType = 0
        End If

        ' With no synchronizing form set, or when the caller is already on the form's thread, the
        ' event is raised synchronously here. Otherwise BeginInvoke queues the marshaller on the
        ' form's thread and returns without waiting for handlers. Both branches build their own
        ' event args from the same decoded values.
        If pSynchroForm Is Nothing OrElse pSynchroForm.InvokeRequired = False Then
            If CardType = 1 Then
                OnRTVerifyFingerEx(New VerifyUserIndexEventArgs(Packet, CardData))
            Else
                OnRTVerifyRFIDEx(New VerifyUserCodeEventArgs(Packet, CardData))
            End If
        Else
            If CardType = 1 Then
                pSynchroForm.BeginInvoke(OnRTVerifyFingerMarshaller, New VerifyUserIndexEventArgs(Packet, CardData))
            Else
                pSynchroForm.BeginInvoke(OnRTVerifyRFIDMarshaller, New VerifyUserCodeEventArgs(Packet, CardData))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Raises the event on whatever thread calls it, so calling it directly skips the form
    ''' marshalling done in OnRTVerifyUser.
    ''' </summary>
    Protected Sub OnRTVerifyRFIDEx(EA As VerifyUserCodeEventArgs)
        RaiseEvent RTVerifyRFID(Me, EA)
    End Sub

    Protected Sub OnRTVerifyFingerEx(EA As VerifyUserIndexEventArgs)
        RaiseEvent RTVerifyFinger(Me, EA)
    End Sub


    ''' <summary>
    ''' Same four-byte minimum as OnRTVerifyUser. The fifth byte is cast straight to ReadDeviceEnum
    ''' with no range check, so a byte that matches no member passes through as a bare number. A
    ''' four-byte payload gives NotSpecified.
    ''' </summary>
    Protected Sub OnRTRFIDRead(Packet As ZPacket)
        Dim CardData As UInteger = System.BitConverter.ToUInt32(Packet.Data, 0)
        Dim ReadSource As ReadDeviceEnum
        If Packet.Data.Length >= 5 Then
            ReadSource = CType(Packet.Data(4), ReadDeviceEnum)
        Else
            ReadSource = ReadDeviceEnum.NotSpecified
        End If

        If pSynchroForm Is Nothing OrElse pSynchroForm.InvokeRequired = False Then
            OnRTRFIDReadEx(New RFIDReadEventArgs(Packet, CardData, ReadSource))
        Else
            pSynchroForm.BeginInvoke(OnRTRFIDReadMarshaller, New RFIDReadEventArgs(Packet, CardData, ReadSource))
        End If
    End Sub

    Protected Sub OnRTRFIDReadEx(EA As RFIDReadEventArgs)
        RaiseEvent RTRFIDRead(Me, EA)
    End Sub


    Protected Sub OnRTKeyPress(Packet As ZPacket)
        ' Only the first byte is used, widened to Integer, so Key ranges from 0 to 255. An empty
        ' Data array makes the index throw.
        Dim Key As Integer = Packet.Data(0)

        If pSynchroForm Is Nothing OrElse pSynchroForm.InvokeRequired = False Then
            OnRTKeyPressEx(New KeyPressEventArgs(Packet, Key))
        Else
            pSynchroForm.BeginInvoke(OnRTKeyPressMarshaller, New KeyPressEventArgs(Packet, Key))
        End If
    End Sub

    Protected Sub OnRTKeyPressEx(EA As KeyPressEventArgs)
        RaiseEvent RTKeyPress(Me, EA)
    End Sub


    Protected Sub OnRTAlarm(Packet As ZPacket)
        Dim EA As AlarmEventArgs
        ' The payload length picks the constructor. For 4 or 8 bytes only the first byte is used,
        ' cast to AlarmEnum. For 12 bytes, the UInt16 at offset 6 is passed before the one at
        ' offset 4, followed by the UInt32 at offset 8. Any other length, including zero, builds
        ' the args from the packet alone.
        If Packet.Data.Length = 4 OrElse Packet.Data.Length = 8 Then
            EA = New AlarmEventArgs(Packet, CType(Packet.Data(0), AlarmEnum))
        ElseIf Packet.Data.Length = 12 Then
            EA = New AlarmEventArgs(Packet, System.BitConverter.ToUInt16(Packet.Data, 6), System.BitConverter.ToUInt16(Packet.Data, 4), System.BitConverter.ToUInt32(Packet.Data, 8))
        Else
            EA = New AlarmEventArgs(Packet)
        End If

        If pSynchroForm Is Nothing OrElse pSynchroForm.InvokeRequired = False Then
            OnRTAlarmEx(EA)
        Else
            pSynchroForm.BeginInvoke(OnRTAlarmMarshaller, EA)
        End If
    End Sub

    Protected Sub OnRTAlarmEx(EA As AlarmEventArgs)
        RaiseEvent RTAlarm(Me, EA)
    End Sub


    Protected Sub OnRTUnlock(Packet As ZPacket)
        If pSynchroForm Is Nothing OrElse pSynchroForm.InvokeRequired = False Then
            OnRTUnlockEx(New ZTermRealTimeEventEventArgs(Packet))
        Else
            pSynchroForm.BeginInvoke(OnRTUnlockMarshaller, New ZTermRealTimeEventEventArgs(Packet))
        End If
    End Sub

    Protected Sub OnRTUnlockEx(EA As ZTermRealTimeEventEventArgs)
        RaiseEvent RTUnlock(Me, EA)
    End Sub


    Protected Sub OnRTEnrollUser(Packet As ZPacket)
        ' The first four bytes are read as a signed Int32 and then converted. When their top bit
        ' is set the value is negative, and CUInt throws OverflowException unless integer overflow
        ' checks are turned off for the project.
        Dim EA As New EnrollUserEventArgs(Packet, CUInt(System.BitConverter.ToInt32(Packet.Data, 0)))

        If pSynchroForm Is Nothing OrElse pSynchroForm.InvokeRequired = False Then
            OnRTEnrollUserEx(EA)
        Else
            pSynchroForm.BeginInvoke(OnRTEnrollUserMarshaller, EA)
        End If
    End Sub

    Protected Sub OnRTEnrollUserEx(EA As EnrollUserEventArgs)
        RaiseEvent RTEnrollUser(Me, EA)
    End Sub


    Protected Sub OnRTEnrollFinger(Packet As ZPacket)
        If pSynchroForm Is Nothing OrElse pSynchroForm.InvokeRequired = False Then
            OnRTEnrollFingerEx(New ZTermRealTimeEventEventArgs(Packet))
        Else
            pSynchroForm.BeginInvoke(OnRTEnrollFingerMarshaller, New ZTermRealTimeEventEventArgs(Packet))
        End If
    End Sub

    Protected Sub OnRTEnrollFingerEx(EA As ZTermRealTimeEventEventArgs)
        RaiseEvent RTEnrollFinger(Me, EA)
    End Sub


    Protected Sub OnRTAttendance(Packet As ZPacket)
        If pSynchroForm Is Nothing OrElse pSynchroForm.InvokeRequired = False Then
            ' UserCodeMaxLength is read here, on the receiving thread, before any marshalling, so
            ' the args carry the value that held when the packet arrived.
            OnRTAttendanceEx(New ZtermAttendanceEventArgs(Packet, UserCodeMaxLength))
        Else
            pSynchroForm.BeginInvoke(OnRTAttendanceMarshaller, New ZtermAttendanceEventArgs(Packet, UserCodeMaxLength))
        End If
    End Sub

    Protected Sub OnRTAttendanceEx(EA As ZtermAttendanceEventArgs)
        RaiseEvent RTAttendance(Me, EA)
    End Sub


    Protected Sub OnRTCaptureFinger(Packet As ZPacket)
        If pSynchroForm Is Nothing OrElse pSynchroForm.InvokeRequired = False Then
            OnRTCaptureFingerEx(New ZTermRealTimeEventEventArgs(Packet))
        Else
            pSynchroForm.BeginInvoke(OnRTCaptureFingerMarshaller, New ZTermRealTimeEventEventArgs(Packet))
        End If
    End Sub

    Protected Sub OnRTCaptureFingerEx(EA As ZTermRealTimeEventEventArgs)
        RaiseEvent RTCaptureFinger(Me, EA)
    End Sub




    Protected Sub OnRTUnknownEvent(Packet As ZPacket)
        If pSynchroForm Is Nothing OrElse pSynchroForm.InvokeRequired = False Then
            ' Nothing is decoded; handlers get only the raw packet.
            OnRTUnknownEventEx(New ZTermRealTimeEventEventArgs(Packet))
        Else
            pSynchroForm.BeginInvoke(OnRTUnknownEventMarshaller, New ZTermRealTimeEventEventArgs(Packet))
        End If
    End Sub

    Protected Sub OnRTUnknownEventEx(EA As ZTermRealTimeEventEventArgs)
        RaiseEvent RTUnknownEvent(Me, EA)
    End Sub
#End Region

#Region " Events "
    ''' <summary>
    ''' Carries an empty EventArgs. When BeginInvoke is used, this returns at once, so the
    ''' connection work that follows may already be under way before handlers run.
    ''' </summary>
    Protected Sub OnBeforeConnection()
        If pSynchroForm Is Nothing OrElse pSynchroForm.InvokeRequired = False Then
            OnBeforeConnectionEx()
        Else
            pSynchroForm.BeginInvoke(OnBeforeConnectionMarshaller)
        End If
    End Sub

    Protected Sub OnBeforeConnectionEx()
        RaiseEvent BeforeConnection(Me, New EventArgs)
    End Sub

    Protected Sub OnAfterConnection(EA As ConnectionEventArgs)
        If pSynchroForm Is Nothing OrElse pSynchroForm.InvokeRequired = False Then
            OnAfterConnectionEx(EA)
        Else
            pSynchroForm.BeginInvoke(OnAfterConnectionMarshaller, EA)
        End If
    End Sub

    Protected Sub OnAfterConnectionEx(EA As ConnectionEventArgs)
        RaiseEvent AfterConnection(Me, EA)
    End Sub


    ''' <summary>
    ''' Like OnBeforeConnection, this is not awaited when marshalled, so handlers may run after the
    ''' disconnection has started.
    ''' </summary>
    Protected Sub OnBeforeDisconnection()
        If pSynchroForm Is Nothing OrElse pSynchroForm.InvokeRequired = False Then
            OnBeforeDisconnectionEx()
        Else
            pSynchroForm.BeginInvoke(OnBeforeDisconnectionMarshaller)
        End If
    End Sub

    Protected Sub OnBeforeDisconnectionEx()
        RaiseEvent BeforeDisconnection(Me, New EventArgs)
    End Sub

    Protected Sub OnAfterDisconnection(EA As DisconnectionEventArgs)
        If pSynchroForm Is Nothing OrElse pSynchroForm.InvokeRequired = False Then
            OnAfterDisconnectionEx(EA)
        Else
            pSynchroForm.BeginInvoke(OnAfterDisconnectionMarshaller, EA)
        End If
    End Sub

    Protected Sub OnAfterDisconnectionEx(EA As DisconnectionEventArgs)
        RaiseEvent AfterDisconnection(Me, EA)
    End Sub


    ''' <summary>
    ''' Unlike the other events, this uses Invoke, which blocks until the handlers have run on the
    ''' form's thread. Anything the handlers set on EA is therefore in place when this method
    ''' returns to its caller.
    ''' </summary>
    Protected Sub OnPinRequest(EA As PinRequestEventArgs)
        If pSynchroForm Is Nothing OrElse pSynchroForm.InvokeRequired = False Then
            OnPinRequestEx(EA)
        Else
            pSynchroForm.Invoke(OnPinRequestMarshaller, EA)
        End If
    End Sub

    Protected Sub OnPinRequestEx(EA As PinRequestEventArgs)
        RaiseEvent PinRequest(Me, EA)
    End Sub

    Protected Sub OnDataDownloadStart(EA As DataDownloadStartEventArgs)
        If pSynchroForm Is Nothing OrElse pSynchroForm.InvokeRequired = False Then
            OnDataDownloadStartEx(EA)
        Else
            pSynchroForm.BeginInvoke(OnDataDownloadStartMarshaller, EA)
        End If
    End Sub

    Protected Sub OnDataDownloadStartEx(EA As DataDownloadStartEventArgs)
        RaiseEvent DataDownloadStart(Me, EA)
    End Sub

    ''' <summary>
    ''' Progress args queued through BeginInvoke can reach handlers after the download has moved on,
    ''' so handlers must not assume the transfer is still at the reported point.
    ''' </summary>
    Protected Sub OnDataDownloadProgress(EA As DataDownloadProgressEventArgs)
        If pSynchroForm Is Nothing OrElse pSynchroForm.InvokeRequired = False Then
            OnDataDownloadProgressEx(EA)
        Else
            pSynchroForm.BeginInvoke(OnDataDownloadProgressMarshaller, EA)
        End If
    End Sub

    Protected Sub OnDataDownloadProgressEx(EA As DataDownloadProgressEventArgs)
        RaiseEvent DataDownloadProgress(Me, EA)
    End Sub

    Protected Sub OnDataDownloadEnd(EA As DataDownloadEndEventArgs)
        If pSynchroForm Is Nothing OrElse pSynchroForm.InvokeRequired = False Then
            OnDataDownloadEndEx(EA)
        Else
            pSynchroForm.BeginInvoke(OnDataDownloadEndMarshaller, EA)
        End If
    End Sub

    Protected Sub OnDataDownloadEndEx(EA As DataDownloadEndEventArgs)
        RaiseEvent DataDownloadEnd(Me, EA)
    End Sub


    Protected Sub OnDumpConfigProgress(EA As DumpConfigProgressEventArgs)
        If pSynchroForm Is Nothing OrElse pSynchroForm.InvokeRequired = False Then
            OnDumpConfigProgressEx(EA)
        Else
            pSynchroForm.BeginInvoke(OnDumpConfigProgressMarshaller, EA)
        End If
    End Sub

    Protected Sub OnDumpConfigProgressEx(EA As DumpConfigProgressEventArgs)
        RaiseEvent DumpConfigProgress(Me, EA)
    End Sub


    ''' <summary>
    ''' Asynchronous when marshalled, so the caller goes on before the error handlers have seen the
    ''' exception details.
    ''' </summary>
    Protected Sub OnUnexpectedError(EA As UnexpectedErrorEventArgs)
        If pSynchroForm Is Nothing OrElse pSynchroForm.InvokeRequired = False Then
            OnUnexpectedErrorEx(EA)
        Else
            pSynchroForm.BeginInvoke(OnUnexpectedErrorMarshaller, EA)
        End If
    End Sub

    Protected Sub OnUnexpectedErrorEx(EA As UnexpectedErrorEventArgs)
        RaiseEvent UnexpectedError(Me, EA)
    End Sub


    ''' <summary>
    ''' Empty in the base class, so an override needs no call to the base implementation.
    ''' </summary>
    Protected Overridable Sub OnRegisterEvents(Value As Boolean)
    End Sub

    ''' <summary>
    ''' The Address setter calls this with the new, untrimmed address before pAddress changes, so
    ''' inside an override the Address property still returns the old value.
    ''' </summary>
    Protected Overridable Sub OnAddressChange(NewAddress As String)
    End Sub
#End Region

#Region " Static "
    Public Shared ReadOnly Property Models As String()
        Get
            ' Builds a fresh array of member names on each call, so callers may change it freely.
            ' It is sorted with the default culture-aware string comparison.
            Dim rVal As String() = [Enum].GetNames(GetType(ZTermModel))
            Array.Sort(rVal)
            Return rVal
        End Get
    End Property

    Public Shared Function GetManufacturer(Model As ZTermModel) As String
        Select Case Model
            ' PW200 and PW230 get one fixed manufacturer string. Every other member, and any value
            ' with no member name, gets the other string.
            Case ZTermModel.PW200, ZTermModel.PW230
                Return "Fabrikam Systems Ltd."
            Case Else
                Return "Northwind Devices Ltd."
        End Select
    End Function

    Public Shared Function GetManufacturer(Model As String) As String
        Dim tmp As ZTermModel
        ' This Enum.TryParse overload is case-sensitive and also accepts numeric text. For
        ' example, "pw200" fails to parse and gets the same result as any model other than PW200
        ' and PW230.
        If [Enum].TryParse(Of ZTermModel)(Model, tmp) = False Then
            Return "Northwind Devices Ltd."
        Else
            Return GetManufacturer(tmp)
        End If
    End Function

    Public Shared Function GetConfigKeyName(Key As ConfigKeyEnum) As String
        ' The first declared name, so an alias (declared last) never reaches the device.
        Dim retVal As String = GetType(ConfigKeyEnum).GetFields(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static).First(Function(F) CType(F.GetValue(Nothing), ConfigKeyEnum) = Key).Name
        ' Key names with a leading underscore are reported with "~" instead. For example,
        ' "_SerialNumber" becomes "~SerialNumber". An undefined key makes First throw.
        If retVal.StartsWith("_") Then
            retVal = "~" & retVal.Substring(1)
        End If
        Return retVal
    End Function

    <Obsolete("Usare GetConfigKeyName")>
    Public Shared Function GetOptionConfigKeyName(Key As ConfigKeyEnum) As String
        ' Enum.GetName does not define which name it returns when several members share a value.
        ' GetConfigKeyName instead picks the first declared field.
        Dim retVal As String = [Enum].GetName(GetType(ConfigKeyEnum), Key)
        If retVal.StartsWith("_") Then
            retVal = "~" & retVal.Substring(1)
        End If
        Return retVal
    End Function
#End Region

#Region " Basic Properties "
    Public ReadOnly Property StandardName As String
        Get
            ' The name is included only if it is already cached, so this never triggers a device
            ' read. For example, cached name "Gate" and address "X" give "Gate [X]", and with no
            ' cached name the result is "[X]".
            Return String.Format("{0}[{1}]", If(NameRequested = True, Me.Name & " ", ""), Me.Address)
        End Get
    End Property

    Public Property Pin As Integer
        Get
            Return pPin
        End Get
        Set(value As Integer)
            pPin = value
        End Set
    End Property

    Public Property Tag As Object
        Get
            Return pTag
        End Get
        Set(value As Object)
            pTag = value
        End Set
    End Property

    Public ReadOnly Property Authenticated As Boolean
        Get
            ' Reflects only the pFailedAuth field and does not contact the device.
            Return Not pFailedAuth
        End Get
    End Property

    Public ReadOnly Property UserFormat As UsersRecordFormat
        Get
            ' Reading Platform may query the device on first use. For example, " abc-tft " becomes
            ' "ABC-TFT" and yields Long, as does any platform ending in "10".
            Dim tmpPlatform As String = Platform.Trim.ToUpper()
            If tmpPlatform.EndsWith("TFT") OrElse tmpPlatform.EndsWith("10") Then
                Return UsersRecordFormat.Long
            Else
                Return UsersRecordFormat.Small
            End If
        End Get
    End Property

    Public Shared ReadOnly Property UserFormat(Model As String, Platform As String) As UsersRecordFormat
        Get
            ' Model is trimmed and uppercased, but Platform is only compared case-insensitively
            ' and not trimmed, so a leading space prevents the "ZMM" match. For example, "pw160 "
            ' becomes "PW160" and gives Long.
            Model = Model.ToUpper.Trim()
            If Model = "PW140" Or Model = "PW160" Or Model = "PW165" OrElse Platform.StartsWith("ZMM", StringComparison.OrdinalIgnoreCase) Then
                Return UsersRecordFormat.Long
            Else
                Return UsersRecordFormat.Small
            End If
        End Get
    End Property

    Public Shared ReadOnly Property UserFormat(Model As ZTermModel, Platform As String) As UsersRecordFormat
        Get
            ' Model.ToString gives the member name, so the model rules match by name. This shared
            ' rule differs from the instance UserFormat, which looks only at the platform suffix.
            Return UserFormat(Model.ToString(), Platform)
        End Get
    End Property

    Public ReadOnly Property AttendanceLogFormat As AttendanceLogFormat
        Get
            Dim tmpPlatform As String = Platform.Trim.ToUpper()
            Dim DeviceType As String = If(DeviceModel(), "").Trim.ToUpper()

            ' The platform suffix is checked first, so the _ExtendFmt option is read from the
            ' device only for platforms that end in neither "TFT" nor "10".
            If tmpPlatform.EndsWith("TFT") OrElse tmpPlatform.EndsWith("10") Then
                Return ZENMEFEN.ZLib.AttendanceLogFormat.Long
            ElseIf ReadOption(ConfigKeyEnum._ExtendFmt) = True Then
                Return ZENMEFEN.ZLib.AttendanceLogFormat.Small
            Else
                Return ZENMEFEN.ZLib.AttendanceLogFormat.ExtraSmall
            End If
        End Get
    End Property

    Public Property Address As String
        Get
            Return pAddress
        End Get
        Set(value As String)
            ' An optional "{...}" suffix carries a privilege token that is stripped before
            ' storing. For example, "host{DEAUTH}" gives index 4, token "DEAUTH" and value "host".
            ' Any other token must pass CheckPrivilegedUserKey against the stripped address. A
            ' Nothing value throws at EndsWith.
            If value.EndsWith("}") AndAlso value.IndexOf("{") >= 0 Then
                Dim index As Integer = value.IndexOf("{")
                Dim PrAdSt As String = value.Substring(index + 1, value.Length - index - 2)
                value = value.Substring(0, index)

                If PrAdSt = "DEAUTH" Then
                    PrivilegedUser = False
                ElseIf CheckPrivilegedUserKey(value, PrAdSt) Then
                    PrivilegedUser = True
                Else
                    ' Thrown before OnAddressChange and the assignment, so a bad token leaves both
                    ' the address and PrivilegedUser unchanged.
                    Throw New FormatException("Address not in valid format")
                End If
            End If

            OnAddressChange(value)
            ' The suffix is removed before trimming, so "host {DEAUTH}" stores "host", while the
            ' hook still receives the untrimmed "host ".
            pAddress = value.Trim()
        End Set
    End Property

    ''' <summary>
    ''' Small allows 8 characters and Long allows 24. Every overload below funnels into this one, so
    ''' an unexpected format always surfaces as this ArgumentException.
    ''' </summary>
    Public Shared ReadOnly Property UserNameMaxLength(UserFormat As UsersRecordFormat) As Integer
        Get
            Dim rVal As Integer
            Select Case UserFormat
                Case UsersRecordFormat.Small
                    rVal = 8
                Case UsersRecordFormat.Long
                    rVal = 24
                Case Else
                    Throw New ArgumentException("UserFormat " & UserFormat.ToString() & " non valido")
            End Select
            Return rVal
        End Get
    End Property

    Public Shared ReadOnly Property UserNameMaxLength(Model As ZTermModel, Platform As String) As Integer
        Get
            ' For example, model PW140 maps to Long through UserFormat, giving 24.
            Return UserNameMaxLength(UserFormat(Model, Platform))
        End Get
    End Property

    Public Shared ReadOnly Property UserNameMaxLength(Model As String, Platform As String) As Integer
        Get
            Return UserNameMaxLength(UserFormat(Model, Platform))
        End Get
    End Property

    Public ReadOnly Property UserNameMaxLength As Integer
        Get
            Return UserNameMaxLength(UserFormat)
        End Get
    End Property

    ''' <summary>
    ''' Small allows 5 characters and Long allows 8, with the same funnelling and exception as
    ''' UserNameMaxLength.
    ''' </summary>
    Public Shared ReadOnly Property UserPasswordMaxLength(UserFormat As UsersRecordFormat) As Integer
        Get
            Dim rVal As Integer
            Select Case UserFormat
                Case UsersRecordFormat.Small
                    rVal = 5
                Case UsersRecordFormat.Long
                    rVal = 8
                Case Else
                    Throw New ArgumentException("UserFormat " & UserFormat.ToString() & " non valido")
            End Select
            Return rVal
        End Get
    End Property

    Public Shared ReadOnly Property UserPasswordMaxLength(Model As ZTermModel, Platform As String) As Integer
        Get
            Return UserPasswordMaxLength(UserFormat(Model, Platform))
        End Get
    End Property

    Public Shared ReadOnly Property UserPasswordMaxLength(Model As String, Platform As String) As Integer
        Get
            Return UserPasswordMaxLength(UserFormat(Model, Platform))
        End Get
    End Property

    Public ReadOnly Property UserPasswordMaxLength As Integer
        Get
            Return UserPasswordMaxLength(UserFormat)
        End Get
    End Property

    ''' <summary>
    ''' Default property, so term("X") tells whether "X" is cached. It never reads the device.
    ''' </summary>
    Default Public ReadOnly Property CustomValueRequested(Name As String) As Boolean
        Get
            Return pCustomValues.ContainsKey(Name)
        End Get
    End Property

    Public Property CustomValue(Name As String) As String
        Get
            ' The first read fetches the key "C_" & Name from the device and caches whatever comes
            ' back, even Nothing. Later reads return the cached value until SetCustomValueCache
            ' with Nothing removes it.
            If pCustomValues.ContainsKey(Name) = False Then
                pCustomValues.Add(Name, ReadConfig("C_" & Name))
            End If
            Return pCustomValues(Name)
        End Get
        Set(value As String)
            ' The device write comes first, so if it throws, the cache keeps its previous value.
            WriteConfig("C_" & Name, value)
            If pCustomValues.ContainsKey(Name) Then
                pCustomValues(Name) = value
            Else
                pCustomValues.Add(Name, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Touches only the cache and never the device. Passing Nothing evicts the entry, so the next
    ''' CustomValue read goes back to the device.
    ''' </summary>
    Public Sub SetCustomValueCache(Name As String, Value As String)
        If Value IsNot Nothing Then
            If pCustomValues.ContainsKey(Name) Then
                pCustomValues(Name) = Value
            Else
                pCustomValues.Add(Name, Value)
            End If
        Else
            If pCustomValues.ContainsKey(Name) Then
                pCustomValues.Remove(Name)
            End If
        End If
    End Sub

    Public ReadOnly Property MemoryStatusRequested As Boolean
        Get
            Return pLastStatusRequested
        End Get
    End Property

    Public ReadOnly Property MemoryStatus As DeviceMemoryStatus
        Get
            ' Calls GetMemoryStatus only when no status has been requested yet. After that, the
            ' cached pLastStatus is returned until something resets pLastStatusRequested.
            If pLastStatusRequested = False Then
                GetMemoryStatus()
            End If
            Return pLastStatus
        End Get
    End Property

    Public ReadOnly Property ProductionDateRequested As Boolean
        Get
            Return (pProductionDate > Date.MinValue)
        End Get
    End Property

    Public ReadOnly Property ProductionDate(Optional ForceRead As Boolean = False) As DateTime
        Get
            ' Date.MinValue marks "not read yet", and ForceRead bypasses the cache.
            If pProductionDate = Date.MinValue OrElse ForceRead Then
                Dim tmp As String = ReadConfig(ConfigKeyEnum._ProductTime)
                ' Checks the separator positions of the "yyyy-MM-dd HH:mm:ss" pattern before
                ' parsing with a fixed culture. Text that is not empty but shorter than 17
                ' characters makes Substring throw instead of falling back.
                If tmp IsNot Nothing AndAlso tmp <> "" AndAlso tmp.Substring(4, 1) = "-" AndAlso tmp.Substring(7, 1) = "-" AndAlso tmp.Substring(10, 1) = " " AndAlso tmp.Substring(13, 1) = ":" AndAlso tmp.Substring(16, 1) = ":" Then
                    pProductionDate = DateTime.ParseExact(tmp, "yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.GetCultureInfo("en-US"))
                Else
                    ' The fallback is later than Date.MinValue, so it is cached and
                    ' ProductionDateRequested turns True even though no real date was read.
                    pProductionDate = New DateTime(2000, 1, 1)
                End If
            End If
            Return pProductionDate
        End Get
    End Property

    Public ReadOnly Property SerialNumberRequested As Boolean
        Get
            Return (pSerialNumber IsNot Nothing)
        End Get
    End Property

    Public ReadOnly Property SerialNumber As String
        Get
            ' If the read gives Nothing, the field stays Nothing and the next access asks the
            ' device again.
            If pSerialNumber Is Nothing Then
                pSerialNumber = ReadConfig(ConfigKeyEnum._SerialNumber)
            End If
            Return pSerialNumber
        End Get
    End Property

    Public ReadOnly Property NameRequested As Boolean
        Get
            Return (pName IsNot Nothing)
        End Get
    End Property

    Public Property Name As String
        Get
            If pName Is Nothing Then
                pName = ReadConfig(ConfigKeyEnum.PWName)
            End If
            Return pName
        End Get
        Set(value As String)
            ' VB string comparison treats Nothing as "". While the name is unread, setting ""
            ' writes nothing, and any other value is written to the device.
            If pName <> value Then
                pName = value
                WriteConfig(ConfigKeyEnum.PWName, pName)
            End If
        End Set
    End Property

    Public ReadOnly Property FirmwareVerRequested As Boolean
        Get
            Return (pFirmwareVer IsNot Nothing)
        End Get
    End Property

    Public ReadOnly Property FirmwareVer As String
        Get
            If pFirmwareVer Is Nothing Then
                pFirmwareVer = GetFirmwareVer()
            End If
            Return pFirmwareVer
        End Get
    End Property

    Public ReadOnly Property PlatformRequested As Boolean
        Get
            Return (pPlatform IsNot Nothing)
        End Get
    End Property

    Public ReadOnly Property Platform As String
        Get
            If pPlatform Is Nothing Then
                pPlatform = ReadConfig(ConfigKeyEnum._Platform)
            End If
            Return pPlatform
        End Get
    End Property

    Public ReadOnly Property CustDataRequested As Boolean
        Get
            Return (pCustData IsNot Nothing)
        End Get
    End Property

    Public Property CustData(Optional ForceRead As Boolean = False) As String
        Get
            ' ForceRead rereads even when a value is cached. Manufacturer and DeviceModel pass
            ' their own ForceRead through to this getter.
            If ForceRead OrElse pCustData Is Nothing Then
                pCustData = ReadConfig(ConfigKeyEnum._CustData)
            End If
            Return pCustData
        End Get
        Set(value As String)
            ' The cache is updated before the write, so if WriteConfig throws, the getter still
            ' returns the new value.
            pCustData = value
            WriteConfig(ConfigKeyEnum._CustData, pCustData)
        End Set
    End Property

    Public ReadOnly Property ManufacturerRequested As Boolean
        Get
            Return (pManufacturer IsNot Nothing)
        End Get
    End Property

    Public ReadOnly Property Manufacturer(Optional ForceRead As Boolean = False) As String
        Get
            If ForceRead OrElse pManufacturer Is Nothing Then
                Try
                    If Not pPWInfoInCustData Then
                        ' Any exception in these reads, including Trim on a Nothing result, is
                        ' caught below and leads to the CustData path.
                        pManufacturer = ReadConfig(ConfigKeyEnum._OEMVendor).Trim()
                        Dim PWOEMVendor As String = ReadConfig("PWOEMVendor").Trim()

                        ' The PWOEMVendor key wins when it is non-empty and different. For
                        ' example, _OEMVendor "A" with PWOEMVendor "B" gives "B", and PWOEMVendor
                        ' "" keeps "A".
                        If PWOEMVendor <> "" AndAlso PWOEMVendor <> pManufacturer Then
                            pManufacturer = PWOEMVendor
                        End If
                    Else
                        ' Reads CustData, forcing a reread when ForceRead is set, and sets
                        ' pPWInfoInCustData only when pManufacturer already holds a non-empty
                        ' value.
                        Dim tmpCustData As String = CustData(ForceRead)
                        If pManufacturer IsNot Nothing AndAlso pManufacturer <> "" Then
                            pPWInfoInCustData = True
                        End If
                    End If
                Catch ex As Exception
                    Dim tmpCustData As String = CustData(ForceRead)
                    If pManufacturer IsNot Nothing AndAlso pManufacturer <> "" Then
                        pPWInfoInCustData = True
                    End If
                End Try
            End If
            Return pManufacturer
        End Get
    End Property

    Public ReadOnly Property DeviceModelRequested As Boolean
        Get
            Return (pDeviceModel IsNot Nothing)
        End Get
    End Property

    Public ReadOnly Property DeviceModel(Optional ForceRead As Boolean = False) As String
        Get
            If ForceRead OrElse pDeviceModel Is Nothing Then
                Try
                    If Not pPWInfoInCustData Then
                        ' Same pattern as Manufacturer: the "PWDeviceName" key overrides
                        ' _DeviceName when it is non-empty and different, and exceptions fall
                        ' through to the CustData path.
                        pDeviceModel = ReadConfig(ConfigKeyEnum._DeviceName).Trim()
                        Dim tmp As String = ReadConfig("PWDeviceName").Trim()

                        If tmp <> "" AndAlso tmp <> pDeviceModel Then
                            pDeviceModel = tmp
                        End If
                    Else
                        Dim tmpCustData As String = CustData(ForceRead)
                        If pDeviceModel IsNot Nothing AndAlso pDeviceModel <> "" Then
                            pPWInfoInCustData = True
                        End If
                    End If
                Catch ex As Exception
                    Dim tmpCustData As String = CustData(ForceRead)
                    If pDeviceModel IsNot Nothing AndAlso pDeviceModel <> "" Then
                        pPWInfoInCustData = True
                    End If
                End Try
            End If
            Return pDeviceModel
        End Get
    End Property

    Public ReadOnly Property DeviceModelEnum(Optional ForceRead As Boolean = False) As ZTermModel
        Get
            Dim tmpVal As ZTermModel
            ' Enum.TryParse is case-sensitive here and accepts numeric text. A Nothing or
            ' unmatched model name gives ZTermModel.Unknown.
            If [Enum].TryParse(DeviceModel(ForceRead), tmpVal) Then
                Return tmpVal
            Else
                Return ZTermModel.Unknown
            End If
        End Get
    End Property

    Public ReadOnly Property DeviceIDRequested As Boolean
        Get
            Return (pDeviceID IsNot Nothing)
        End Get
    End Property

    Public Property DeviceID(Optional ForceRead As Boolean = False) As String
        Get
            If ForceRead OrElse pDeviceID Is Nothing Then
                pDeviceID = ReadConfig(ConfigKeyEnum.DeviceID).Trim
                ' The stored "ID" custom value is the reference. When the device's DeviceID key
                ' differs, the device is overwritten with it. An empty custom value takes the
                ' device's ID instead.
                If CustomValue("ID") = "" Then
                    CustomValue("ID") = pDeviceID
                ElseIf CustomValue("ID") <> pDeviceID Then
                    WriteConfig(ConfigKeyEnum.DeviceID, CustomValue("ID"))
                    pDeviceID = CustomValue("ID")
                End If
            End If
            Return pDeviceID
        End Get
        Set(value As String)
            ' The order is device key first, then the "ID" custom value (which writes its own
            ' "C_ID" key), then the cache. A failure partway leaves the later steps undone.
            WriteConfig(ConfigKeyEnum.DeviceID, value)
            CustomValue("ID") = value
            pDeviceID = value
        End Set
    End Property

    ''' <summary>
    ''' This returns True when either the cached or the device ID differed from the "ID" custom
    ''' value. The custom value wins and is written to the device if needed; an empty one takes
    ''' the device's ID.
    ''' </summary>
    Public Function VerifyDeviceID() As Boolean
        Dim rVal As Boolean = False
        Dim customVal As String = CustomValue("ID")
        ' DeviceID(True) forces a device read, and its getter also stores the device's ID as the
        ' custom value, so pDeviceID already equals customVal at the next check.
        If customVal = "" Then customVal = DeviceID(True)
        If pDeviceID Is Nothing OrElse pDeviceID <> customVal Then
            rVal = True
        End If
        pDeviceID = customVal

        ' This compares against the raw device text, while the DeviceID getter trims it. For
        ' example, if the device returns "7 ", then pDeviceID is "7", the values differ, rVal
        ' becomes True and "7" is written back.
        Dim devVal As String = ReadConfig(ConfigKeyEnum.DeviceID)
        If devVal <> pDeviceID Then
            rVal = True
            WriteConfig(ConfigKeyEnum.DeviceID, pDeviceID)
        End If

        Return rVal
    End Function

    Public ReadOnly Property FingerprintAlgorithmRequested As Boolean
        Get
            ' Zero serves as the "not read yet" sentinel for both this property and the getter.
            Return (pFingerprintAlgorithm <> 0)
        End Get
    End Property

    Public Property FingerprintAlgorithm(Optional ForceRead As Boolean = False) As FingerprintAlgorithmEnum
        Get
            If pFingerprintAlgorithm = 0 OrElse ForceRead Then
                Dim tmp As String = ReadConfig(ConfigKeyEnum._ZKFPVersion)
                ' On failure TryParse leaves the field at zero, and it is then overwritten with
                ' Unknown. Numeric text parses too, as does any defined member name.
                If Not [Enum].TryParse(Of FingerprintAlgorithmEnum)(tmp, pFingerprintAlgorithm) Then
                    pFingerprintAlgorithm = FingerprintAlgorithmEnum.Unknown
                End If
            End If
            Return pFingerprintAlgorithm
        End Get
        Set(value As FingerprintAlgorithmEnum)
            If pFingerprintAlgorithm <> value Then
                pFingerprintAlgorithm = value
                ' CStr on an enum yields its numeric value, not its name, and the getter's
                ' TryParse accepts that numeric text back.
                WriteConfig(ConfigKeyEnum._ZKFPVersion, CStr(pFingerprintAlgorithm))
            End If
        End Set
    End Property

    Public ReadOnly Property Fingerprints As FingerprintsList
        Get
            If pFingerprints Is Nothing Then
                ' Depends on ReadFingerprints to fill pFingerprints, and it is retried on every
                ' access while the field stays Nothing.
                ReadFingerprints()
            End If

            If pFingerprints IsNot Nothing Then
                Return pFingerprints
            Else
                ' A fresh empty list is returned and not stored, so anything added to it is lost
                ' on the next access.
                Return New FingerprintsList()
            End If
        End Get
    End Property

#End Region

End Class
