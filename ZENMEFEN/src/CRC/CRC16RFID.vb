''' <summary>
''' http://www.powerfulws.com/doc/PowerfulWS/C_/Free_C__Source_Code_CRC16_Algorithm_for_RFID_Protocol_and_Standard.html
''' </summary>
''' <remarks></remarks>
Namespace CRC
    Public Class CRC16RFID
        Implements ICRC16, ICRC
        ' -------CRC16--------
        'x16+x12+x5+1
        'Poly=0x8408(0x1021)
        'Init(preload) Value=0xFFFF
        Private pInitialValue As UShort
        ''' <summary>
        ''' Holds the result of the most recent GetUShort call; Bytes and UShort read it, so both
        ''' return 0 until a checksum has been computed.
        ''' </summary>
        Private LastCRC As UShort
        Sub New()
            pInitialValue = CType(&HFFFF, UShort)
        End Sub
        <CLSCompliant(False)> Sub New(ByVal InitialValue As UShort)
            pInitialValue = InitialValue
        End Sub
        <CLSCompliant(False)> Public ReadOnly Property InitialValue As UShort

            Get
                Return pInitialValue
            End Get
        End Property
        ''' <summary>
        ''' Computes a reflected CRC-16 (lowest bit first): each byte is XORed into the low bits of
        ''' the register, then the register is shifted right eight times, XORing in 0x8408 whenever
        ''' the bit shifted out was 1. No final inversion is applied. If Count is 0, Preload is
        ''' returned unchanged.
        ''' </summary>
        Private Function CalcCrc16(ByVal Data() As Byte, ByVal StartIndex As Integer, ByVal Count As Integer, Optional ByVal Preload As UShort = &HFFFF) As UShort
            Dim Crc16 As UShort
            Crc16 = Preload
            For i As Integer = StartIndex To StartIndex + Count - 1
                Crc16 = Crc16 Xor Data(i)
                For j As Integer = 0 To 7
                    ' The low bit is tested before the shift because it decides whether the
                    ' polynomial is folded in.
                    If (Crc16 And 1) Then
                        Crc16 = Crc16 >> 1
                        Crc16 = Crc16 Xor &H8408US
                    Else
                        Crc16 >>= 1
                    End If
                Next
            Next
            Return Crc16
        End Function

        <CLSCompliant(False)> Public Function GetUShort(ByVal Buf() As Byte) As UShort Implements ICRC16.GetUShort
            Return GetUShort(Buf, 0, Buf.Length)
        End Function
        <CLSCompliant(False)> Public Function GetUShort(ByVal Buf() As Byte, ByVal StartIndex As Integer, ByVal Count As Integer) As UShort Implements ICRC16.GetUShort
            ' Passes the instance preload, so a value given to the constructor overrides the
            ' optional default of 0xFFFF.
            LastCRC = CalcCrc16(Buf, StartIndex, Count, pInitialValue)
            Return LastCRC
        End Function
        Public Function GetBytes(ByVal Buf() As Byte) As Byte() Implements ICRC.GetBytes
            ' BitConverter uses the machine's byte order, so on little-endian hardware the low
            ' byte of the CRC comes first.
            Return BitConverter.GetBytes(GetUShort(Buf))
        End Function
        Public Function GetBytes(ByVal Buf() As Byte, ByVal StartIndex As Integer, ByVal Count As Integer) As Byte() Implements ICRC.GetBytes
            Return BitConverter.GetBytes(GetUShort(Buf, StartIndex, Count))
        End Function
        Public ReadOnly Property Bytes As Byte() Implements ICRC.Bytes
            Get
                Return BitConverter.GetBytes(LastCRC)
            End Get
        End Property
        <CLSCompliant(False)> Public ReadOnly Property [UShort] As UShort Implements ICRC16.[UShort]
            Get
                Return LastCRC
            End Get
        End Property
    End Class
End Namespace
