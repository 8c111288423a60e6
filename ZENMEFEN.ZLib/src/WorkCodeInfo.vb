' Describes a device work code, a number of at most 8 digits plus a description of at most 24
' characters, and converts it to and from a fixed 36-byte record. Every constructor assigns
' through the Code and Description setters, so records read from a buffer pass the same limits.
' WorkCodesList stores the descriptors keyed by Code.
Imports System.Collections.ObjectModel
''' <summary>
''' Descrittore di un workcode
''' </summary>
Public Class WorkCodeInfo : Implements IEquatable(Of WorkCodeInfo)
    Private pCode As Integer
    Private pDescription As String
    Public Const RecordLen As Integer = 36

    Public Sub New()
        Code = 0
        Description = ""
    End Sub

    Public Sub New(ByVal Code As Integer, ByVal Description As String)
        Me.Code = Code
        Me.Description = If(Description, "")
    End Sub

    Public Sub New(ByVal Buf() As Byte, ByVal StartOffset As Integer)
        Dim S As String = Binary.GetCString(Buf, StartOffset + 2, 9)
        ' Code is passed ByRef, so the parsed number is written back through the Code setter; nine
        ' digits such as 123456789 parse but then throw ArgumentOutOfRangeException.
        If SHA.CheckNumericStr(S) AndAlso Integer.TryParse(S, Code) Then
        Else
            Throw New ArgumentException("Codice non valido: " & SHA.StringClean(S))
        End If
        ' Same layout GetRawBuf writes: code in the 9 bytes at offset 2, description in the 25 at
        ' offset 11; the first two bytes are not read.
        Dim D As String = Binary.GetCString(Buf, StartOffset + 11, 25)
        Description = D
    End Sub

    Public Property Code() As Integer
        Get
            Return pCode
        End Get
        Set(ByVal value As Integer)
            If value < 0 OrElse value > 99999999 Then Throw New ArgumentOutOfRangeException("Codice workcode accetta valori tra 0 e 99999999")
            pCode = value
        End Set
    End Property

    ''' <summary>
    ''' Checks text without building an object: "12.4" rounds to 12 and passes, "99999999.5" rounds
    ''' to even 100000000 and fails, and blank or non-numeric text fails.
    ''' </summary>
    Public Shared Function CheckCode(ByVal Code As String) As Boolean
        Code = If(Code, "").Trim
        If Code = "" Then
            Return False
        ElseIf Not IsNumeric(Code) Then
            Return False
        ElseIf Math.Round(CDbl(Code)) < 0 OrElse Math.Round(CDbl(Code)) > 99999999 Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Property Description() As String
        Get
            Return If(pDescription, "")
        End Get
        Set(ByVal value As String)
            If value IsNot Nothing AndAlso value.Length > 24 Then Throw New ArgumentOutOfRangeException("La descrizione del workcode deve essere lunga al massimo 24 caratteri")
            pDescription = If(value, "")
        End Set
    End Property

    ''' <summary>
    ''' An 8-digit code and a 24-character description each leave one byte of their field spare.
    ''' </summary>
    Public Function GetRawBuf() As Byte()
        Dim Buf(RecordLen - 1) As Byte
        Buf(0) = 0
        Buf(1) = 0
        Binary.WriteCString(CStr(Code), Buf, 2, 9)
        Binary.WriteCString(Description, Buf, 11, 25)
        Return Buf
    End Function

    Public Function GetCodeRawBuf() As Byte()
        Dim Buf(8) As Byte
        Binary.WriteCString(CStr(Code), Buf, 0, 9)
        Return Buf
    End Function

    ''' <summary>
    ''' Skips the Code setter's range check, so any Integer is written as given.
    ''' </summary>
    Public Shared Function GetCodeRawBuf(ByVal Code As Integer) As Byte()
        Dim Buf(8) As Byte
        Binary.WriteCString(CStr(Code), Buf, 0, 9)
        Return Buf
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj IsNot Nothing AndAlso obj.GetType Is GetType(WorkCodeInfo) Then
            Return Equals(CType(obj, WorkCodeInfo))
        Else
            Return False
        End If
    End Function

    Public Overloads Function Equals(ByVal other As WorkCodeInfo) As Boolean Implements IEquatable(Of WorkCodeInfo).Equals
        Return other IsNot Nothing AndAlso pCode = other.pCode AndAlso If(pDescription, "") = If(other.pDescription, "")
    End Function

    Public Overrides Function ToString() As String
        ' Code 42 with description "Ufficio" gives "000000042 Ufficio".
        Return String.Format("{0:000000000} {1}", Me.Code, Me.Description)
    End Function

End Class

''' <summary>
''' Lista di workcode
''' </summary>
Public Class WorkCodesList : Inherits KeyedCollection(Of Integer, WorkCodeInfo)
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The key is read at insertion, so two items with the same Code make Add throw
    ''' ArgumentException, and changing Code afterwards leaves the item under its old key.
    ''' </summary>
    Protected Overrides Function GetKeyForItem(ByVal item As WorkCodeInfo) As Integer
        Return item.Code
    End Function
End Class
