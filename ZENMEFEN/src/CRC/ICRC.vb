' Defines contracts for checksum calculators: ICRC returns a checksum as bytes for a whole buffer
' or a StartIndex/Count slice, and ICRC16 and ICRC32 inherit it, adding the same overloads
' returning unsigned integers.
Namespace CRC
Public Interface ICRC
    Function GetBytes(ByVal Buf As Byte()) As Byte()
    Function GetBytes(ByVal Buf As Byte(), ByVal StartIndex As Integer, ByVal Count As Integer) As Byte()
    ReadOnly Property Bytes() As Byte()

End Interface
''' <summary>
''' Flagged non-CLS-compliant because its UInt16 members fall outside the Common Language
''' Specification.
''' </summary>
<CLSCompliant(False)> Public Interface ICRC16
    Inherits ICRC
    <CLSCompliant(False)> ReadOnly Property [UShort]() As UInt16
    <CLSCompliant(False)> Function GetUShort(ByVal Buf As Byte()) As UInt16
    <CLSCompliant(False)> Function GetUShort(ByVal Buf As Byte(), ByVal StartIndex As Integer, ByVal Count As Integer) As UInt16
End Interface
<CLSCompliant(False)> Public Interface ICRC32
    Inherits ICRC
    <CLSCompliant(False)> ReadOnly Property [UInteger]() As UInt32
    <CLSCompliant(False)> Function GetUInteger(ByVal Buf As Byte()) As UInt32
    <CLSCompliant(False)> Function GetUInteger(ByVal Buf As Byte(), ByVal StartIndex As Integer, ByVal Count As Integer) As UInt32
End Interface
End Namespace
