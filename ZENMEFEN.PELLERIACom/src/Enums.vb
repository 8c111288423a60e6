''' <summary>
''' Gathers the enumerations shared across the program. Most take implicit values counting from 0 in
''' declaration order, so reordering their members changes the numbers wherever those values are
''' stored or compared.
''' </summary>
Public Enum ArchiveFormat As Byte
    OrigTimbsOnly = 0
    OrigAndEditTimbs = 1
    OrigAndEditTimbsWithTermID = 2
End Enum

Public Enum EventType
    Info
    Warning
    [Error]
    Debug
End Enum

Public Enum FunctionalityLevelEnum
    PWZCOM
    EASYPRE
End Enum

Public Enum SoundEnum
    RFIDRead
End Enum

Public Enum TimbDirectionEnum
    NotSet
    [In]
    Out
End Enum

Public Enum TimbEditOperation
    Change
    Delete
End Enum

Public Enum TimbEditRecordStateEnum
    Unchanged
    ToInsert
    ToUpdate
    ToDelete
End Enum

''' <summary>
''' The values are not contiguous: 2 and 3 have no name. Unknown is -1, so the default value 0 reads
''' as Keyboard rather than Unknown.
''' </summary>
Public Enum TimbFileRecordMediaEnum
    Unknown = -1
    Keyboard = 0
    [Fingerprint] = 1
    [RFID] = 4
End Enum

Public Enum TimeCardFileOptionEnum
    OneFilePerUser
    OneFileOnly
End Enum

Public Enum TimeCardFormatEnum
    PDF
    Excel
    Word
    Image
End Enum

Public Enum WebPasswordStatusEnum
    '1 = il suo valore è chiaro, 2 = il suo valore è criptato
    NotSet
    PlainText
    Encrypted
End Enum

''' <summary>
''' &amp;HB is 11, the Win32 WM_SETREDRAW message, which turns a window's redrawing off or on.
''' </summary>
Public Enum WindowMessages As Integer
    WM_SETREDRAW = &HB
End Enum
