''' <summary>
''' The values are the codes used by the terminal. Unknown = 0 covers codes not listed.
''' </summary>
Public Enum AlarmEnum
    AntiDismantle = &H37    ' Antimanomissione
    ReleaseButton = &H35    ' Egress Pressed / Open Relay
    CloseDoor = &H36    ' Door Not Closed
    Duress = &HFFFF         ' Duress - Coercion
    Unknown = 0             ' Unknown
End Enum

Public Enum AccessContactConfigEnum
    ElectricLock = &H0       ' Elettroserratura - Deadbolt control/Lock control
    ScheduledBell = &H1     ' Campanella programmata
    RelayLike = ElectricLock
    Bell = ScheduledBell
End Enum

Public Enum AttendanceLogFormat
    Small = 0
    [Long] = 1
    ExtraSmall = 2
End Enum

''' <summary>
''' Stored as a Byte, so every value stays within 0–255. Unknown is 255.
''' </summary>
Public Enum AttendanceType As Byte
    Fingerprint = 1
    Keyboard = &H3
    RFID = 4
    Palm = 25
    External = 101
    Web = 254
    Unknown = &HFF
    ' Used by the program's own records (inferred values)
    NotSpecified = 0
    RFID2 = 2
    RFIDWorktocco = 102
    Aura = 103
    RFIDWeb = 253
End Enum

''' <summary>
''' Byte-sized selector for the data set to clear. All = 0.
''' </summary>
Public Enum ClearDataEnum As Byte
    All = 0
    AttendanceLog = 1
    FingerTemplates = 2
    OldUsers = 3
    OpLog = 4
    Users = &H5
    UData = 6
    Workcode = 17
    UsersOnly = Users
End Enum
