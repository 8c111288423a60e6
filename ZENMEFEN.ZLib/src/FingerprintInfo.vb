''' <summary>
''' One fingerprint template. In a template dump each item is u16 UserIndex, u8 finger index,
''' u8 flag (1 = valid), then the template.
''' </summary>
Public Class FingerprintInfo
    Public UserIndex As UInt16
    Public FingerprintIndex As Byte
    Public Template As Byte()

    ''' <param name="Len">Item length without its leading u16 length field</param>
    Public Sub New(ByVal Buf() As Byte, ByVal Offset As Integer, ByVal Len As Integer)
        If Len < 4 Then Throw New ArgumentException("Impronta troppo corta: " & Len & " byte")
        UserIndex = BitConverter.ToUInt16(Buf, Offset)
        FingerprintIndex = Buf(Offset + 2)
        ReDim Template(Len - 5)
        Array.Copy(Buf, Offset + 4, Template, 0, Len - 4)
    End Sub

    Public Sub New(ByVal UserIndex As UInt16, ByVal FingerIndex As Byte, ByVal Template As Byte())
        Me.UserIndex = UserIndex
        Me.FingerprintIndex = FingerIndex
        Me.Template = Template
    End Sub
End Class
