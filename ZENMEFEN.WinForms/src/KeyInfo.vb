''' <summary>
''' Holds one key of a layout: its normal text, optional shifted text, a width (1 when not given)
''' and the rectangle set through SetPosition. It also holds a reference to the owning
''' KeyboardControl, which KeyRowInfo keeps current.
''' </summary>
Public Class KeyInfo
    Public NormalValue As String
    Public ShiftedValue As String
    Public Width As Single
    Public Rect As Rectangle

    Private _Keyboard As KeyboardControl
    Public Property Keyboard() As KeyboardControl
        Get
            Return _Keyboard
        End Get
        Set(ByVal value As KeyboardControl)
            _Keyboard = value
        End Set
    End Property

    Public Sub New(ByVal Value As String)
        Me.New(Value, Nothing, 1)
    End Sub
    Public Sub New(ByVal Value As String, ByVal Width As Single)
        Me.New(Value, Nothing, Width)
    End Sub
    Public Sub New(ByVal NormalValue As String, ByVal ShiftedValue As String, ByVal Width As Single)
        Me.NormalValue = NormalValue
        Me.ShiftedValue = ShiftedValue
        Me.Width = Width
    End Sub

    Friend Sub SetPosition(ByVal Rect As Rectangle)
        Me.Rect = Rect
    End Sub
End Class
