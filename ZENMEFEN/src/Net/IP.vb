' Builds IPv4 addresses from 32-bit unsigned integers in two byte orders; the private constructor
' leaves only the shared functions usable.
Namespace Networking

    Public Class IP
        Private Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Creates an IPAddress from an integer in IP format (example: 2130706433 -> "127.0.0.1")
        ''' </summary>
        ''' <param name="IntegerAddress"></param>
        <System.CLSCompliant(False)> _
        Shared Function FromInteger(ByVal IntegerAddress As UInteger) As System.Net.IPAddress
            Dim i As Integer
            Dim IpBytes() As Byte
            Dim IntegerByte(0 To 3) As Byte
            IpBytes = BitConverter.GetBytes(IntegerAddress)

            ' GetBytes yields machine byte order, and reversing puts the high byte first on a
            ' little-endian host, so 2130706433 (0x7F000001) gives bytes 127,0,0,1.
            For i = 0 To 3
                IntegerByte(i) = IpBytes(3 - i)
            Next

            Return New System.Net.IPAddress(IntegerByte)
        End Function

        <System.CLSCompliant(False)> _
        Shared Function FromAPIInt(ByVal APIInt As UInteger) As System.Net.IPAddress
            ' Keeps machine byte order unchanged, the inverse of Extenders.GetAPIInt.
            Return New System.Net.IPAddress(BitConverter.GetBytes(APIInt))
        End Function

    End Class


End Namespace
