''' <summary>
''' Byte and bit helpers
''' </summary>
Public Class Binary

    Public Enum Endianess
        LittleEndian
        BigEndian
    End Enum

    ''' <summary>Bytes of a hexadecimal string; separators (":", "-", ".", spaces) are ignored</summary>
    Public Shared Function GetByteArray(ByVal HexString As String) As Byte()
        Dim s As String = System.Text.RegularExpressions.Regex.Replace(HexString, "[\s:\-\.]", "")
        Dim r(s.Length \ 2 - 1) As Byte
        For i As Integer = 0 To r.Length - 1
            r(i) = Convert.ToByte(s.Substring(i * 2, 2), 16)
        Next
        Return r
    End Function

    Public Shared Function GetHexStr(ByVal Bytes() As Byte, Optional ByVal Separator As String = "") As String
        Return String.Join(Separator, Bytes.Select(Function(b) b.ToString("X2")))
    End Function

    Public Shared Function GetUnsignedValue(ByVal Bytes() As Byte) As UInt32
        Return CUInt(GetSignedValue(Bytes, 0, Bytes.Length, Endianess.LittleEndian))
    End Function

    ''' <summary>Value of Count bytes from Offset</summary>
    Public Shared Function GetSignedValue(ByVal Bytes() As Byte, ByVal Offset As Integer, ByVal Count As Integer, ByVal Order As Endianess) As Long
        Dim v As Long = 0
        For i As Integer = 0 To Count - 1
            v = v Or (CLng(Bytes(Offset + If(Order = Endianess.LittleEndian, i, Count - 1 - i))) << (8 * i))
        Next
        Return v
    End Function

    Public Shared Function GetBit(ByVal Value As UInt32, ByVal Bit As Byte) As Boolean
        Return (Value And (1UI << Bit)) <> 0
    End Function

    Public Shared Function SetBit(ByVal Value As UInt32, ByVal Bit As Byte, ByVal State As Boolean) As UInt32
        Return If(State, Value Or (1UI << Bit), Value And Not (1UI << Bit))
    End Function

    ''' <summary>Reverses the order of all the bits of Bytes (the first bit becomes the last)</summary>
    Public Shared Sub InvertBits(ByVal Bytes() As Byte)
        InvertBitsPerByte(Bytes)
        Array.Reverse(Bytes)
    End Sub

    ''' <summary>Reverses the order of the bits inside each byte</summary>
    Public Shared Sub InvertBitsPerByte(ByVal Bytes() As Byte)
        For i As Integer = 0 To Bytes.Length - 1
            Dim b As Integer = 0
            For j As Integer = 0 To 7
                If (Bytes(i) And (1 << j)) <> 0 Then b = b Or (1 << (7 - j))
            Next
            Bytes(i) = CByte(b)
        Next
    End Sub

    Public Shared Function CalcXORCheck8(ByVal Bytes() As Byte, ByVal Offset As Integer, ByVal Count As Integer) As Byte
        Dim x As Byte = 0
        For i As Integer = Offset To Offset + Count - 1
            x = x Xor Bytes(i)
        Next
        Return x
    End Function

    Public Shared Function AreArrayEqual(ByVal A() As Byte, ByVal B() As Byte) As Boolean
        If A Is Nothing OrElse B Is Nothing Then Return A Is B
        Return A.SequenceEqual(B)
    End Function

    ''' <summary>Text of a zero-terminated string in a field of MaxLength bytes</summary>
    Public Shared Function GetCString(ByVal Buf() As Byte, ByVal Offset As Integer, ByVal MaxLength As Integer) As String
        Dim Len As Integer = 0
        While Len < MaxLength AndAlso Offset + Len < Buf.Length AndAlso Buf(Offset + Len) <> 0
            Len += 1
        End While
        Return System.Text.Encoding.Default.GetString(Buf, Offset, Len)
    End Function

    ''' <summary>Writes Text zero-terminated into a field of MaxLength bytes (cut to MaxLength - 1 bytes, rest zeroed)</summary>
    Public Shared Sub WriteCString(ByVal Text As String, ByVal Buf() As Byte, ByVal Offset As Integer, ByVal MaxLength As Integer)
        Dim b() As Byte = System.Text.Encoding.Default.GetBytes(If(Text, ""))
        Array.Clear(Buf, Offset, MaxLength)
        Array.Copy(b, 0, Buf, Offset, Math.Min(b.Length, MaxLength - 1))
    End Sub

End Class
