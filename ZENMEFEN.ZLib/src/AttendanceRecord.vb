''' <summary>
''' One attendance log record (numbers little-endian, time as ZTerm.DecodeDateTime reads it):
''' Long (40 bytes): u16 user index, Code[24], u8 verify type, u32 time, u8 status, u32 work
''' code, 4 reserved.
''' Small (16 bytes): u32 numeric code, u32 time, u8 verify type, u8 status, 2 reserved, u32 work
''' code.
''' ExtraSmall (8 bytes): u16 user index, u8 verify type, u32 time, u8 status.
''' </summary>
Public Class AttendanceRecord
    Public ReadOnly DateTime As Date
    ''' <summary>
    ''' Function key / in-out status chosen on the terminal.
    ''' </summary>
    Public ReadOnly Status As Byte
    Public ReadOnly Type As AttendanceType
    Public ReadOnly WorkCode As UInteger
    ''' <summary>
    ''' User index (Long and ExtraSmall records); ExtraSmall records carry no other user code.
    ''' </summary>
    Public ReadOnly UserCodeOld As UInt16
    ''' <summary>User code; for ExtraSmall records ZTerm.ReadAttendanceLog sets it from the terminal's user list</summary>
    Friend UserCode As String

    Public Sub New(ByVal Buf() As Byte, ByVal Pos As Integer, ByVal Format As AttendanceLogFormat)
        Select Case Format
            Case AttendanceLogFormat.Long
                UserCodeOld = BitConverter.ToUInt16(Buf, Pos)
                UserCode = Binary.GetCString(Buf, Pos + 2, 24)
                Type = CType(Buf(Pos + 26), AttendanceType)
                DateTime = ZTerm.DecodeDateTime(BitConverter.ToUInt32(Buf, Pos + 27))
                Status = Buf(Pos + 31)
                WorkCode = BitConverter.ToUInt32(Buf, Pos + 32)
            Case AttendanceLogFormat.Small
                UserCode = CStr(BitConverter.ToUInt32(Buf, Pos))
                DateTime = ZTerm.DecodeDateTime(BitConverter.ToUInt32(Buf, Pos + 4))
                Type = CType(Buf(Pos + 8), AttendanceType)
                Status = Buf(Pos + 9)
                WorkCode = BitConverter.ToUInt32(Buf, Pos + 12)
            Case Else
                UserCodeOld = BitConverter.ToUInt16(Buf, Pos)
                UserCode = CStr(UserCodeOld)
                Type = CType(Buf(Pos + 2), AttendanceType)
                DateTime = ZTerm.DecodeDateTime(BitConverter.ToUInt32(Buf, Pos + 3))
                Status = Buf(Pos + 7)
        End Select
    End Sub

    Public Shared Function RecordLen(ByVal Format As AttendanceLogFormat) As Integer
        Select Case Format
            Case AttendanceLogFormat.Long
                Return 40
            Case AttendanceLogFormat.Small
                Return 16
            Case Else
                Return 8
        End Select
    End Function

    Public Function GetUserCode() As String
        Return UserCode
    End Function

    Public Overrides Function ToString() As String
        Return String.Format("{0} {1:yyyy-MM-dd HH:mm:ss} {2} {3} {4}", UserCode, DateTime, Status, Type, WorkCode)
    End Function
End Class
