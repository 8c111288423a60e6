Imports System.Text
Imports System.IO

Namespace CRC
    ''' <summary>
    ''' Standard CRC-32 through CRCTool: polynomial 0x04C11DB7, reflected input and output, preload
    ''' and final XOR 0xFFFFFFFF. The ASCII bytes of "123456789" give 0xCBF43926. LastCRC keeps the
    ''' latest result for Bytes and UInteger.
    ''' </summary>
    Public Class CRC32
        Implements ICRC32, ICRC
        Private Tool As CRCTool = New CRCTool(CRCTool.CRCCode.CRC32, _
                                  CRCTool.CRCInitialValueEnum.CRC32Std, _
                                  CRCTool.CRCPolyEnum.CRC32Std)
        Private LastCRC As UInteger
        <CLSCompliant(False)> Public Function GetUInteger(ByVal Buf() As Byte) As UInteger Implements ICRC32.GetUInteger
            Return GetUInteger(Buf, 0, Buf.Length)
        End Function
        <CLSCompliant(False)> Public Function GetUInteger(ByVal Buf() As Byte, ByVal StartIndex As Integer, ByVal Count As Integer) As UInteger Implements ICRC32.GetUInteger
            ' CRCBitByBitFast masks its result to 32 bits, so the conversion to UInteger cannot
            ' overflow.
            LastCRC = CType(Tool.CRCBitByBitFast(Buf, StartIndex, Count), UInteger)
            Return LastCRC
        End Function
        Public Function GetBytes(ByVal Buf() As Byte) As Byte() Implements ICRC.GetBytes
            Return BitConverter.GetBytes(GetUInteger(Buf))
        End Function
        Public Function GetBytes(ByVal Buf() As Byte, ByVal StartIndex As Integer, ByVal Count As Integer) As Byte() Implements ICRC.GetBytes
            Return BitConverter.GetBytes(GetUInteger(Buf, StartIndex, Count))
        End Function
        Public ReadOnly Property Bytes As Byte() Implements ICRC.Bytes
            Get
                Return BitConverter.GetBytes(LastCRC)
            End Get
        End Property
        <CLSCompliant(False)> Public ReadOnly Property [UInteger]() As UInteger Implements ICRC32.[UInteger]
            Get
                Return LastCRC
            End Get
        End Property
        ' -------CRC32--------
        'x32+x26+x23+x22+x16+x12+x11+x10+x8+x7+x5+x4+x2+1
        'Poly=0x04C11DB7(0xEDB88320)
        'Init(preload) Value=0xFFFFFFFF
        ''' <summary>
        ''' This function calculates the CRC32 by looping through each
        ''' byte in the file,
        ''' updating the current CRC32 through a lookup table
        ''' to get the newly calculated CRC32.  It's a really cool sample function 
        ''' you can use
        ''' in your code. 
        ''' </summary>
        ''' <param name="FileName">Path and file name of the file for CRC 
        ''' calculation</param>
        ''' <returns>An unsigned long value representing the CRC32 value
        ''' </returns>
        <CLSCompliant(False)> Public Shared Function GetFileCRC32(ByVal FileName As String) As UInteger
            Dim FS As FileStream = Nothing ' File stream object
            ' Any exception from opening, reading or calculating reaches the caller as an
            ' ApplicationException naming the file. Finally still closes the stream.
            Try
                ' Set initial variable values
                Dim CRC32Result As Integer = &HFFFFFFFF
                ' Declared 0 To 4096, one element more than ReadSize. Only the first Count bytes
                ' of each read are used.
                Dim Buffer(4096) As Byte
                Dim ReadSize As Integer = 4096
                Dim Count As Integer
                ' Has 257 slots, of which 0 to 255 are filled. Tmp is always in that range.
                Dim CRC32Table(256) As Integer
                Dim DWPolynomial As Integer = &HEDB88320
                Dim DWCRC As Integer
                Dim I, J As Integer

                ' Open file for reading
                FS = New FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)

                ' Read first buffer full from the file
                Count = FS.Read(Buffer, 0, ReadSize)

                ' Calculate CRC table value
                For I = 0 To 255
                    DWCRC = I
                    For J = 8 To 1 Step -1
                        If DWCRC And 1 Then
                            ' Emulates a logical right shift on a signed Integer. Clearing bit 0
                            ' makes the division exact, and the mask drops the copied sign bit.
                            ' Example: &H80000000 \ 2 is &HC0000000, masked to &H40000000.
                            DWCRC = (DWCRC And &HFFFFFFFE) \ 2 And &H7FFFFFFF
                            DWCRC = DWCRC Xor DWPolynomial
                        Else
                            DWCRC = (DWCRC And &HFFFFFFFE) \ 2 And &H7FFFFFFF
                        End If
                    Next J
                    CRC32Table(I) = DWCRC
                Next I

                ' Loop through each buffer of file until the end is reached
                Do While Count > 0
                    ' Calculate new CRC by passing buffer byte by byte
                    ' to CRC32 table using bitwise shift operators
                    Dim Tmp As Integer
                    ' An empty file never reaches this loop, so the final Not turns the initial -1
                    ' into 0.
                    For I = 0 To Count - 1
                        Tmp = (CRC32Result And &HFF) Xor _
                              Buffer(I)
                        ' Starting from -1 (&HFFFFFFFF), this yields &H00FFFFFF: the register
                        ' shifted right by 8 with zeros entering at the top.
                        CRC32Result = _
                          (CRC32Result And &HFFFFFF00) \ &H100 _
                          And &HFFFFFF
                        ' use &HFFFFFF00 and "\" &H100 instead of ">>" 8,
                        ' &HFFFFFF clears the sign bits of the Integer
                        CRC32Result = CRC32Result Xor CRC32Table(Tmp)
                    Next I

                    ' Read next buffer of 4k bytes
                    ' from file before looping back
                    Count = FS.Read(Buffer, 0, ReadSize)
                Loop

                ' Perform the final XOR operation before
                ' returning the CRC32 result.
                CRC32Result = Not CRC32Result

                ' Return the ULONG value to the calling function       
                Return BitConverter.ToUInt32(BitConverter.GetBytes(CRC32Result), 0)
            Catch ex As Exception
                ' handle any errors that may have occurred
                Throw New ApplicationException(String.Format("Error " & _
                              "calculating CRC32 for file {0}", FileName))
            Finally
                If FS IsNot Nothing Then
                    FS.Close()
                    FS.Dispose()
                    FS = Nothing
                End If
            End Try
        End Function
    End Class
End Namespace
