' Defines byte-sized change-log entry kinds, with Other 254 and NotSpecified 255.
Namespace ChangeLog
Public Enum ChangeLogItemType As Byte
    Info = 0
    NewFeature = 1
    Improvement = 2
    BugFix = 3
    Activity = 4
    Other = 254
    NotSpecified = Byte.MaxValue
End Enum
End Namespace
