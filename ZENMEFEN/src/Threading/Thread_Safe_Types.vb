' Wrappers that each hold one value and read and write it through Interlocked, so a reader on
' another thread sees a whole written value. Reads use CompareExchange with equal compare and
' replacement values, which returns the current value and at most rewrites it with itself. For
' Long, the read uses Interlocked.Read instead. Boolean and Byte are kept in an Integer because
' Interlocked has no overloads for those types.
Imports System.Threading

Namespace Concurrency
Public Class ThreadSafeBoolean
    'Internally it makes conversion and also we cannot have an Interlocked.CompareExchange(ref Boolean)
    'so internally we will use integer values
    Private InternalValue As Integer
    Public Sub New()
        InternalValue = 0
    End Sub
    Public Sub New(ByVal InitialValue As Boolean)
        InternalValue = 0
        ' The initial value goes through the Value setter, so it is stored with the same
        ' Interlocked write as every later assignment.
        Value = InitialValue
    End Sub
    Public Property Value As Boolean
        Get
            ' Writes 1 only when the value is already 1, so nothing changes. Any stored value
            ' other than 1 reads as False, and the setter only ever stores 0 or 1.
            Return Interlocked.CompareExchange(InternalValue, 1, 1) = 1
        End Get
        Set(ByVal value As Boolean)
            Interlocked.Exchange(InternalValue, If(value, 1, 0))
        End Set
    End Property
End Class
Public Class ThreadSafeByte
    'Internally it makes conversion and also we cannot have an Interlocked.CompareExchange(ref Byte)
    'so internally we will use integer values
    Private InternalValue As Integer
    Public Sub New()
        InternalValue = 0
    End Sub
    Public Sub New(ByVal InitialValue As Byte)
        InternalValue = 0
        Value = InitialValue
    End Sub
    Public Property Value As Byte
        Get
            ' The stored Integer only comes from a Byte through the setter, so it stays within 0
            ' to 255 and CByte does not overflow.
            Return CByte(Interlocked.CompareExchange(InternalValue, 0, 0))
        End Get
        Set(ByVal value As Byte)
            Interlocked.Exchange(InternalValue, CInt(value))
        End Set
    End Property
End Class
Public Class ThreadSafeInteger
    Private InternalValue As Integer
    Public Sub New()
        InternalValue = 0
    End Sub
    Public Sub New(ByVal InitialValue As Integer)
        InternalValue = 0
        Value = InitialValue
    End Sub
    Public Property Value As Integer
        Get
            Return Interlocked.CompareExchange(InternalValue, 0, 0)
        End Get
        Set(ByVal value As Integer)
            Interlocked.Exchange(InternalValue, value)
        End Set
    End Property
End Class
Public Class ThreadSafeLong
    Private InternalValue As Long
    Public Sub New()
        InternalValue = 0
    End Sub
    Public Sub New(ByVal InitialValue As Long)
        InternalValue = 0
        Value = InitialValue
    End Sub
    Public Property Value As Long
        Get
            ' Interlocked.Read gives an atomic 64-bit read even in a 32-bit process, where a plain
            ' Long read can be split.
            Return Interlocked.Read(InternalValue)
        End Get
        Set(ByVal value As Long)
            Interlocked.Exchange(InternalValue, value)
        End Set
    End Property
End Class
Public Class ThreadSafeSingle
    Private InternalValue As Single
    Public Sub New()
        InternalValue = 0
    End Sub
    Public Sub New(ByVal InitialValue As Single)
        InternalValue = 0
        Value = InitialValue
    End Sub
    Public Property Value As Single
        Get
            ' Only 0.0 is replaced, and only by 0.0, so the stored value is returned unchanged.
            Return Interlocked.CompareExchange(InternalValue, 0.0F, 0.0F)
        End Get
        Set(ByVal value As Single)
            Interlocked.Exchange(InternalValue, value)
        End Set
    End Property
End Class
Public Class ThreadSafeDouble
    Private InternalValue As Double
    Public Sub New()
        InternalValue = 0
    End Sub
    Public Sub New(ByVal InitialValue As Double)
        InternalValue = 0
        Value = InitialValue
    End Sub
    Public Property Value As Double
        Get
            Return Interlocked.CompareExchange(InternalValue, 0.0R, 0.0R)
        End Get
        Set(ByVal value As Double)
            Interlocked.Exchange(InternalValue, value)
        End Set
    End Property
End Class
''' <summary>
''' The Class constraint is what the generic Interlocked.CompareExchange and Exchange overloads
''' require.
''' </summary>
Public Class ThreadSafeClass(Of T As Class)
    Private InternalValue As T
    Public Sub New()
    End Sub
    Public Sub New(ByVal InitialValue As T)
        Value = InitialValue
    End Sub
    Public Property Value As T
        Get
            ' Compares with Nothing and replaces with Nothing, so a reference is returned as it
            ' is, and Nothing stays Nothing.
            Return Interlocked.CompareExchange(InternalValue, Nothing, Nothing)
        End Get
        Set(ByVal value As T)
            Interlocked.Exchange(InternalValue, value)
        End Set
    End Property
End Class
End Namespace
