''' <summary>
''' Byte-sized reply outcome; NoReply is zero, the default for an unassigned value.
''' </summary>
Public Enum SocketCMDResult As Byte
    ReplyOK = 1
    ReplyERR = 2
    ReplyOther = 3
    NoReply = 0
End Enum
