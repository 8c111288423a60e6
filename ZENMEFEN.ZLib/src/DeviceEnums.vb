''' <summary>
''' Shared value types for talking to attendance terminals: which model a terminal is, which
''' configuration parameter is meant, how a connection attempt ended, which hardware a model has,
''' how much log and user memory is in use, and a few protocol choices such as privilege level,
''' fingerprint algorithm and reader source. ZTermModel numbers its members implicitly from Unknown
''' = 0, so PW160 is 1 and PW230 is 24, and inserting a member in the middle shifts every later
''' value. ConfigKeyEnum and ConnectResult give several names to one value, so code that turns a
''' value back into a name cannot tell those aliases apart. ModelFeatures members are distinct
''' powers of two, so they combine with Or and are tested with And.
''' </summary>
Public Enum ZTermModel
    Unknown = 0
    PW160
    PW165
    PW360
    PW380
    PW390
    PW200
    PW90
    PW365
    PW364
    PW394
    PW260
    PW140
    PW366
    PW362
    PW396
    PW495
    PW190
    PW191
    PW192
    PW292
    PW262
    IS560
    I560
    PW230
End Enum

''' <summary>
''' Members count up by one from _AAFO = 0 in listed order, so a key's number is only its position.
''' Adding or removing a key shifts the value of every later key, and any number stored elsewhere
''' would then name a different key. Underscore-prefixed keys come first, then the plain ones.
''' </summary>
Public Enum ConfigKeyEnum
    _AAFO
    _ACWiegand
    _ADMATCH
    _AlgVer
    _APBFO
    _ASDewarpedImage
    _ASFO
    _AuthServer
    _AutoHID
    _CardByteRevert
    _CustData
    _DC
    _DCTZ
    _DeviceName
    _DHCPFunOn
    _DOTZ
    _DSTF
    _Ext485ReaderFunOn
    _ExtendFmt
    _ExtendLockFunOn
    _ExtWGInFunOn
    _FaceAlgVer
    _FaceMThr
    _FaceVThr
    _FlashLed
    _FPRotation
    _FvAlgVer
    _HID
    _iCLASS
    _iCLASSID
    _iCLASSTYPE
    _IclockSvrUI
    _IDBySerial
    _IncThr
    _IntWGInFunOn
    _IsInit
    _IsModule
    _IsOnlyOneSensor
    _IsOnlyRFMachine
    _isRotateCamera
    _IsTestMachine
    _IsWiegandKeyPad
    _LCDType
    _LockFunOn
    _MaxAttLogCount
    _MaxFace7Count
    _MaxFingerCount
    _MaxFvCount
    _MaxP2PConnCnt
    _MaxTL
    _MaxUserCount
    _MaxUserFingerCount
    _MCWKCD
    _MenuStyle
    _MIFARE
    _MIFAREID
    _MinM
    _MinThr
    _ML
    _MODEM
    _MP3
    _MulAlgVer
    _MustChoiceInOut
    _NetworkFunOn
    _NewFPReader
    _OEMVendor
    _One2OneFunOn
    _OPLM1
    _OPLM2
    _OS
    _PIN2Width
    _Platform
    _PowerMngFunOn
    _PrinterFunOn
    _ProcessImage
    _ProductTime
    _RFCardOn
    _RFFPC
    _RFSLen
    _RFSStart
    _RS232FO
    _RS485FO
    _RS485Port
    _SaveBitmap
    _SerialNumber
    _SerialNumberEx
    _ShowName
    _ShowSecond
    _ShowState
    _SMS
    _SSR
    _TopThr
    _UnlockInterval
    _USB232FunOn
    _USBDisk
    _UserExtFmt
    _VALF
    _VideoGain
    _VideQuality
    _WCFO
    _ZKFPVersion
    _ZKFVVersion
    AAMaxCount
    AccessRuleType
    AdminCnt
    AdmRetry
    AdvancedUserAccess
    AlarmAttLog
    AlarmOpLog
    AlarmReRec
    AlwaysShowState
    AntiPassbackOn
    APN
    ArrayFuction
    ASTimeOut
    AttLogCaleType
    AttPhotoForSDK
    AttPhotoFunOn
    AttState
    AttUseTZ
    Auth_DNS
    Auth_URL
    AuthServerCheckMode
    AuthServerEnabled
    AuthServerIP
    AuthServerREQ
    AutoAlarmDelay
    AutoHIDCard
    AutoPowerOff
    AutoPowerOn
    AutoPowerSuspend
    AutoSyncTime
    AutoUPLogTime
    AuxInAlarmFlags
    AuxInCount
    AuxInFunOn
    AuxInKeepTime
    AuxInOption
    AuxOutCount
    BackupTime
    Barcode
    BarCodeFunOn
    BatteryInfo
    BeepToMCU
    BELL
    BiometricMaxCount
    BiometricType
    BiometricVersion
    BKDNS
    BMPFILEPATH
    BreakAdminType
    BreakNormal
    C_ID
    C_InstallationID
    C_LastDaylightYear
    CalenderType
    CameraBright
    CameraContrast
    CameraOpen
    CameraScene
    CaptureAlarm
    CAPTUREPHOTOPATH
    CapturePic
    CapturevfTimes
    CardKey
    CardNumberLen
    CCCKey
    ChangeVersion
    CityrayFun
    ClockTime
    CombVFSendWiegand
    COMKey
    CommandSerialPort
    CommCodePage
    CompatOldFirmware
    ConnectMODEM
    CPX0
    CPX1
    CPX2
    CPX3
    CPY0
    CPY1
    CPY2
    Cur_Lang_Set
    Cur_Lang_Voice_Set
    Cur_Voice_Set
    Cur_VoiceType_Set
    CurServerType
    CurTimeMode
    CustomFontSize
    CustomStateOn
    CutPaper
    DataSerialPort
    DaylightSavingTime
    DaylightSavingTimeOn
    DefaultWorkNumber
    DelLogAfDloadByUdsik
    DelRecord
    desktopStyle
    DetectFpAlg
    DeviceID
    DeviceIDStyle
    DHCP
    DirectionKey
    DLSTMode
    DNS
    Door1CancelKeepOpenDay
    Door1CloseAndLock
    Door1Detectortime
    Door1Drivertime
    Door1FirstCardOpenDoor
    Door1ForcePassWord
    Door1KeepOpenTimeZone
    Door1MultiCardOpenDoor
    Door1MultiCardOpenDoorFunOn
    Door1SensorType
    Door1SupperPassWord
    Door1ValidTZ
    Door1VerifyType
    DoorAlarmStatus
    DoorOpenstatus
    DoorSensorTimeout
    DownloadCardReport
    DownloadCnt 'Número de download de template (count of downloaded fingers)
    DownloadFPCnt
    DSM  'days of notice before system will be disabled
    DtFmt
    DU11
    DU1N
    DUAD
    DUHD
    DUHK
    DUPWD
    EarlyMinute
    ECnt
    EnableCommEndBeep
    EnableFakeFinger
    EnableProxyServer
    ErrTimeInterval
    ERRTimes
    EThreshold
    eu_attlog_udisk_format
    ExAlarmDelay
    ExAlarmPort
    EXT232FunType
    ExternalAC
    ExtHaveParityBits
    ExtIDCardStyle
    ExtIntWGBitsRevert
    ExtIntWGByteRevert
    ExtNeedParity
    ExtReader
    ExtReverseBytesOrders
    ExtSerialPort
    ExtWGInBitsCount 'bit size
    ExtWGInPulseInterval
    ExtWGInPulseWidth
    ExtWiegandInFmt
    FaceAntiFake
    FaceFunOn
    FacePaddingX
    FacePaddingY
    FaceVFFailTime
    FakeFingerFunOn
    FingerFunOn
    FingerSensitivity
    FONTFILEPATH
    FP10DBVersion
    FPMemoryShare
    fpparams
    FPRetry
    FpSelect
    FPSensitivity
    FPVerifyMode
    FreeTime
    FromRight
    FV_HEIGHT
    FV_WIDTH
    FvEThreshold
    FvFunOn
    FVInterval
    FvMode
    FvMThreshold
    FvVThreshold
    GATEIPAddress
    HasFingerThreshold
    HasSupportABCPin
    HaveParityBits
    HavePowerKey
    HeartBeatServer
    HejiraCalendar
    HideSecondMenuIcon
    HiSpeedNet
    HzImeOn
    IclockSvrFun
    IclockSvrPort
    ICLOCKSVRURL
    IDCardBitsCount
    IDCardStyle
    IdleMinute
    IdlePower
    IMEFunOn
    IMEKey
    InterStyle
    IntWGBitsRevert
    IntWGByteRevert
    IntWGInBitsCount
    IntWGInFunOn
    IntWGInPulseInterval
    IntWGInPulseWidth
    IntWiegandInFmt
    IPAddress
    Is232Switch
    IsHolidayValid
    IsLeaveFactory
    IsNeedReversal
    IsNetSwitch
    IsRotatePhoto
    IsSaturdayAndSundayWork
    IsSiteCode
    IsSupportABCPin
    isSupportAlarmExt
    IsSupportFaceAntiFake
    IssupportFaceVFFail
    IsSupportHttps
    IsSupportMCU
    IsSupportNFC
    IsSupportP2P
    IsSupportPoliwareCard
    IsSupportPrint
    IsSupportPull
    IsSupportSSR
    IsSupportTouch
    IsSupportVALFAutoClose
    IsSupportWeb
    IsUploadPhotoOnly
    IsWGSRBFunOn
    IsWorkCodeEx
    KeepOpenDayFunOn
    KeyboardLedDelay
    keyboardStyle
    KeyPadBeep
    keyparamp
    KeyTran
    KeyType
    Language
    LateMinute
    LcdMode
    LimitFaceCount
    LimitFlow
    LimitFpCount
    LocalAlarmOn
    LockCount
    LockDelayStyle
    LockOn
    LockPowerKey
    LockPWRButton
    LogEncrypt
    LogoTime
    LogWithSerialNumber
    LogWithSerialNumberFunOn
    LoopDeleteBlackPic
    LoopDeleteLog
    LoopDeletePic
    MAC
    MachineAlarmOn
    MachineType
    MainMenuStyle
    MasterInbio485
    MasterState
    maxCaptureCount
    MaxFaceInvalidNum
    MaxMQCount
    MCUComByI2C
    MCUDog
    MCUDogTime
    MCUOnlyForWdt
    MCUSerial
    MifareSerial
    MifareType
    MinSyncInterval
    Mixor
    ModemDialNumber
    ModemEnable
    ModemKeepLive
    ModemPassword
    ModemUserName
    MSpeed
    MThreshold
    MulFpAlg
    Must1To1
    MustChoiceWorkCode
    MustEnroll
    NeedParity
    NetMask
    netparamm
    NetSpeed
    NetworkOn
    NewLng
    NFCSerial
    NoiseThreshold
    ODD
    OImageHeight
    OImageWidth
    OldVerifyStyle
    OnlyPINCard
    OpenLOGFunOn
    OverValidTime
    P2PHeartServer
    P2PKeepCount
    P2PKeepInterval
    PageState
    PC485AsInbio485
    PermissionType
    PersonalSMSDispTimeOut
    PHOTOFILEPATH
    PhotoFunOn
    PICFILEPATH
    PicQuality
    PowerKeyValue
    PRecCount
    PrintAttTime
    PrintCompanyName
    PrintCurTime
    PrintDeviceNo
    PrintEnrollNumber
    PrinterOn
    PrintName
    PrintState
    PrintVerifyType
    PrintWorkCode
    PriVer
    ProductTimeFunOn
    ProxyServerIP
    ProxyServerPort
    PwdRetry
    PWKEY
    PWName
    RcheckOpenDoor
    Reader1IOState
    Reader1LastTimeAPB
    ReaderCount
    Readvstype
    realTimeEventFlagOne
    realTimeEventFlagTwo
    RecheckMin
    RecheckPrinter
    RedialCount
    RedialTimeInterval
    ReFingerTime
    RemoteAttFunOn
    ReverseBytesOrders
    RmUserSaveTime
    RS232BaudRate
    RS232CRC
    RS232Fun
    RS232On
    RS232Stop
    RS485On
    RSize
    RTCMode
    SaveAttLog
    SaveFailedLog
    SaveFailedLogFunOn
    SaveFingerPicture
    SaveInvalidVFLog
    SCHFontType
    ServerType
    serverVerifyFunOn
    SetGatewayWaitCount
    ShowCheckIn
    showNetStatus
    ShowPhoto
    ShowScore
    ShowServiceInfo
    ShowSiteCode
    SMSCount
    SmsFontSize
    SRBOn
    SRBType
    StandardTime
    StartChgAdPicTime
    StartPosition
    StateMode
    suffixDesc
    SupportLanguage
    SupportSvrModules
    SupportUserValidateDate
    TCPNoDelay
    TCPPort
    TFTKeyLayout
    timeFormat
    TOMenu
    TopFingerThreshold
    TopFingerThresholdDiff
    TOPin
    TOState
    TTS_KEY
    TTS_LOGO
    udisk_att_filemode
    udisk_att_fixname
    udisk_delatt
    udisk_field_fixed1
    udisk_field_set
    udisk_sepliter_type
    udisk_sepliter_value
    UDiskFormat
    UDPPort
    ''' <summary>
    ''' Unknown is an ordinary key in the middle of the list, not 0 and not a default. A
    ''' ConfigKeyEnum variable that was never assigned holds 0, which is _AAFO.
    ''' </summary>
    Unknown
    UnlockPerson
    UploadPhoto
    USB232FunOn
    USB232FunType
    USB232On
    USBBaudRate
    USBClientPort
    UseExtBarcode
    UseExtBarcodeFun
    UseFewerFonts
    UseNewBell
    UserValidTimeFun
    VALFAutoCloseTime
    VerifiedInfoDelay
    VerifyFontSize
    VerifyStyleFunOn
    VoiceNoCopy
    VoiceOn
    VOLUME
    VThreshold
    WallPaperName
    WAVFILEPATH
    WEBPort
    WebRoot
    WebServerIP
    WebServerPort
    WebServerURLModel
    WeekOfMonth1
    WeekOfMonth10
    WeekOfMonth2
    WeekOfMonth3
    WeekOfMonth4
    WeekOfMonth5
    WeekOfMonth6
    WeekOfMonth7
    WeekOfMonth8
    WeekOfMonth9
    WGDuressID
    WGFailedID
    WGOutBitsCount
    WGOutputType
    WGPulseInterval
    WGPulseWidth
    WGSiteCode
    WiegandFmt
    WiegandID
    WiegandInType
    WiegandNeedInit
    WiegandOutType
    WIFI
    WifiOn
    WirelessAddr
    WirelessAuth
    WirelessDHCP
    WirelessGateWay
    WirelessKey
    WirelessMask
    WirelessSSID
    WorkCode
    workCodeInputTimeOut
    ZF_HEIGHT
    ZF_WIDTH
    ZKFaceVersion
    ZKFP09PARAM
    ZKFP10PARAM
    ZKFP50PARAM
    ' Names used by the program with no equivalent key: sent as they are
    UsaLetturaMistaImprontaRFID
    ''' <summary>
    ''' Like UsaLetturaMistaImprontaRFID, these continue the numbering after ZKFP50PARAM, so each
    ''' has its own value and equals no device key.
    ''' </summary>
    InfoLetturaImpronte
    DurataBuzzerPressioneTasto
    SecondiAzzeramentoLCD
    ' Names used by the program for existing keys (aliases stay last: GetConfigKeyName sends the first name)
    cfgMACADDRESS = MAC
    ip = IPAddress
    gateway = GATEIPAddress
    PinHiLow = COMKey
    cfgNOINSENSORE = _IsOnlyRFMachine
    DisabilitaLetturaImpronte = OnlyPINCard
    AbilitaLetturaRFID = _RFCardOn
    SensibilitaLetturaImpronte = FingerSensitivity
    BloccaStaccaSpina = LockPWRButton
    VolumeDiffusioneAudio = VOLUME
    BIT_ConfigAbilitaFeedbackVocale = VoiceOn
    AbilitaBeepTastiera = KeyPadBeep
    FiltroMinutiDoppiaTimbrata = AlarmReRec
    ForzaInserimentoCodiceTimbrata = _MustChoiceInOut
    RichiediCodiceLavoroSempre = MustChoiceWorkCode
End Enum

''' <summary>
''' Failed is 0, Connected 1, Unauthorized 2, Error 3 and Unknown 4. SocketError is set explicitly
''' to 5, the first value after Unknown, so it differs from every other result.
''' </summary>
Public Enum ConnectResult As Integer
    Failed
    Connected
    Unauthorized
    [Error]
    Unknown
    ' Names used by the program for the same results
    OK = Connected
    Timeout = Failed
    UserNotExist = Unauthorized
    UserAlreadyExist = Unauthorized
    EvaluationError = [Error]
    UnknownError = Unknown
    ''' <summary>
    ''' The transport (socket, serial port) could not be opened.
    ''' </summary>
    SocketError = 5
End Enum

''' <summary>
''' Each member is a single bit from &amp;H1 to &amp;H200, so a model's whole hardware set fits in
''' one Integer. For example, ContactRelay Or Keyboard Or Ethernet is &amp;H1 + &amp;H20 + &amp;H200
''' = &amp;H221, and (value And RFIDReader) &lt;&gt; 0 tests for the RFID reader.
''' </summary>
Public Enum ModelFeatures As Integer
    ''' <summary>
    ''' Relé para destrave
    ''' </summary>
    ''' <remarks></remarks>
    ContactRelay = &H1
    ''' <summary>
    ''' Alto-falante
    ''' </summary>
    ''' <remarks></remarks>
    VoiceFeedback = &H2
    ''' <summary>
    ''' Leitor de digitais
    ''' </summary>
    ''' <remarks></remarks>
    FingerprintSensor = &H4
    ''' <summary>
    ''' Leitor de RFID
    ''' </summary>
    ''' <remarks></remarks>
    RFIDReader = &H8
    ''' <summary>
    ''' Leitor de Palma
    ''' </summary>
    ''' <remarks></remarks>
    PalmReader = &H10
    ''' <summary>
    ''' Teclado
    ''' </summary>
    ''' <remarks></remarks>
    Keyboard = &H20
    ''' <summary>
    ''' Gprs
    ''' </summary>
    ''' <remarks></remarks>
    GPRSModule = &H40
    ''' <summary>
    ''' Takes bit &amp;H80, between GPRSModule (&amp;H40) and Wifi (&amp;H100), so no two features
    ''' share a bit.
    ''' </summary>
    ThreeGModule = &H80
    ''' <summary>
    ''' WiFi
    ''' </summary>
    ''' <remarks></remarks>
    Wifi = &H100
    ''' <summary>
    ''' Ethernet
    ''' </summary>
    ''' <remarks></remarks>
    Ethernet = &H200
End Enum

''' <summary>
''' Holds counters for attendance records and for users side by side. Nothing here enforces that
''' Used plus Free equals Total; each field keeps whatever was assigned to it. Being a Structure, it
''' is copied on assignment, so changing a field on a copy leaves the original unchanged.
''' </summary>
Public Structure DeviceMemoryStatus
    Public AttTotal As Integer
    Public AttFree As Integer
    Public AttUsed As Integer

    Public UsersTotal As Integer
    Public UsersFree As Integer
    Public UsersUsed As Integer
End Structure

''' <summary>
''' Stored as a Byte from 0 to 3. Administrator is another name for SuperUser (2), not a fourth
''' level, so converting a Byte of 3 gives Supervisor.
''' </summary>
Public Enum UserPrivileges As Byte
    User = 0
    Enroller = 1
    SuperUser = 2
    Supervisor = 3
    Administrator = SuperUser
End Enum

''' <summary>
''' UseConfigured is -1 so it cannot collide with an algorithm number. Alg9 and Alg10 carry the
''' algorithm number as their value, and Unknown is 0, the value of an unset variable.
''' </summary>
Public Enum FingerprintAlgorithmEnum As Integer
    UseConfigured = -1
    Unknown = 0
    Alg9 = 9
    Alg10 = 10
End Enum

''' <summary>
''' The values are byte codes, not a sequence: 0, 1, &amp;H98 (152) and &amp;H94 (148). Converting
''' any other Byte to this type raises no error but yields a value that matches no member.
''' </summary>
Public Enum ReadDeviceEnum As Byte
    NotSpecified = &H0
    InternalFingerSensor = &H1
    InternalRFID = &H98
    ExternalWiegand = &H94
End Enum

''' <summary>
''' Color or black and white
''' </summary>
''' <remarks></remarks>
Public Enum ModelDisplayType As Integer
    ''' <summary>
    ''' Color is 0, so a ModelDisplayType that was never assigned reads as Color; None is 2.
    ''' </summary>
    Color
    BW
    None
End Enum

''' <summary>
''' Small is 0, so an unset UsersRecordFormat reads as Small.
''' </summary>
Public Enum UsersRecordFormat As Integer
    Small
    ''' <summary>
    ''' Long is in brackets because it is a Visual Basic keyword; its value is 1.
    ''' </summary>
    [Long]
End Enum
