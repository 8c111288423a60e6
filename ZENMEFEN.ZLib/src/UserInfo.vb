''' <summary>
''' One user record of the terminal. Record layouts (fixed-size text fields, not zero-terminated
''' when full; numbers little-endian):
''' Small (28 bytes): u16 Index, u8 privilege, Password[5], Name[8], u32 Card, u8 0, u8 Group,
''' u16 0, u32 numeric Code.
''' Long (72 bytes): u16 Index, u8 privilege, Password[8], Name[24], u32 Card, u8 0, Group[7] as
''' text, u8 0, Code[24].
''' The privilege byte is Privilege * 2, plus 1 when the user is disabled.
''' </summary>
Public Class UserInfo
    Implements IComparable(Of UserInfo), IComparable

    Public Index As UInt16
    Public Code As String
    Public Name As String = ""
    Public Password As String = ""
    Public Card As UInt64
    Public Privilege As UserPrivileges = UserPrivileges.User
    Public Valid As Boolean = True
    Public Group As Byte = 1
    ''' <summary>
    ''' Terminal the user belongs to; UsersList sets it.
    ''' </summary>
    Public Term As ZTerm

    Public Sub New()
    End Sub

    Public Sub New(ByVal Buf() As Byte, ByVal Pos As Integer, ByVal Format As UsersRecordFormat)
        Index = BitConverter.ToUInt16(Buf, Pos)
        Privilege = CType(Buf(Pos + 2) >> 1, UserPrivileges)
        Valid = (Buf(Pos + 2) And 1) = 0
        If Format = UsersRecordFormat.Long Then
            Password = Binary.GetCString(Buf, Pos + 3, 8)
            Name = Binary.GetCString(Buf, Pos + 11, 24)
            Card = BitConverter.ToUInt32(Buf, Pos + 35)
            Byte.TryParse(Binary.GetCString(Buf, Pos + 40, 7), Group)
            Code = Binary.GetCString(Buf, Pos + 48, 24)
        Else
            Password = Binary.GetCString(Buf, Pos + 3, 5)
            Name = Binary.GetCString(Buf, Pos + 8, 8)
            Card = BitConverter.ToUInt32(Buf, Pos + 16)
            Group = Buf(Pos + 21)
            Code = CStr(BitConverter.ToUInt32(Buf, Pos + 24))
        End If
    End Sub

    Public Shared Function RecordLen(ByVal Format As UsersRecordFormat) As Integer
        Return If(Format = UsersRecordFormat.Long, 72, 28)
    End Function

    ''' <summary>
    ''' The record as the terminal stores it. Text longer than its field is cut; a Small record
    ''' needs a numeric Code.
    ''' </summary>
    Public Function GetRawBuf(ByVal Format As UsersRecordFormat) As Byte()
        Dim Buf(RecordLen(Format) - 1) As Byte
        Array.Copy(BitConverter.GetBytes(Index), 0, Buf, 0, 2)
        Buf(2) = CByte((CInt(Privilege) << 1) Or If(Valid, 0, 1))
        If Format = UsersRecordFormat.Long Then
            PutText(Password, Buf, 3, 8)
            PutText(Name, Buf, 11, 24)
            Array.Copy(BitConverter.GetBytes(CUInt(Card)), 0, Buf, 35, 4)
            PutText(CStr(Group), Buf, 40, 7)
            PutText(Code, Buf, 48, 24)
        Else
            Dim NumCode As UInt32
            If Not UInt32.TryParse(If(Code, "0"), NumCode) Then Throw New ArgumentException("Codice utente non numerico: " & Code)
            PutText(Password, Buf, 3, 5)
            PutText(Name, Buf, 8, 8)
            Array.Copy(BitConverter.GetBytes(CUInt(Card)), 0, Buf, 16, 4)
            Buf(21) = Group
            Array.Copy(BitConverter.GetBytes(NumCode), 0, Buf, 24, 4)
        End If
        Return Buf
    End Function

    Private Shared Sub PutText(ByVal Text As String, ByVal Buf() As Byte, ByVal Offset As Integer, ByVal Size As Integer)
        Dim B() As Byte = System.Text.Encoding.Default.GetBytes(If(Text, ""))
        Array.Copy(B, 0, Buf, Offset, Math.Min(B.Length, Size))
    End Sub

    ''' <summary>
    ''' The user's templates among those of its terminal (empty without a terminal).
    ''' </summary>
    Public Function GetFingerprints() As FingerprintsList
        If Term Is Nothing Then Return New FingerprintsList
        Return Term.Fingerprints.GetUserFingerprints(Index)
    End Function

    Public Overrides Function ToString() As String
        Return ToString(False)
    End Function

    Public Overloads Function ToString(ByVal Detailed As Boolean) As String
        If Not Detailed Then Return String.Format("[{0}] {1}", Code, Name)
        Return String.Format("[{0}] {1} (index {2}, {3}, card {4}{5})", Code, Name, Index, Privilege, Card, If(Valid, "", ", disabilitato"))
    End Function

    Public Function CompareTo(ByVal other As UserInfo) As Integer Implements IComparable(Of UserInfo).CompareTo
        Return Index.CompareTo(other.Index)
    End Function

    Private Function CompareToObject(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Return CompareTo(CType(obj, UserInfo))
    End Function
End Class
