''' <summary>
''' Wraps a value so that every assignment through Value raises a cancellable BeforeValueChange,
''' stores the value, sets Changed and then raises AfterValueChange. InitValue loads a value
''' silently and clears Changed, and callers can also reset Changed directly.
''' </summary>
Public Class StatefulValue(Of ItemType)

    Public Class StatefulValueEventArgs
        Public ReadOnly OldValue As ItemType
        Public NewValue As ItemType
        Public Cancel As Boolean

        Protected Friend Sub New(ByVal OldValue As ItemType, ByVal NewValue As ItemType)
            MyClass.OldValue = OldValue
            MyClass.NewValue = NewValue

            MyClass.Cancel = False
        End Sub
    End Class

    Public Delegate Sub BeforeValueChangeEventHandler(ByVal sender As Object, ByVal e As StatefulValueEventArgs)
    Public Delegate Sub AfterValueChangeEventHandler(ByVal sender As Object, ByVal e As StatefulValueEventArgs)
    Public Event BeforeValueChange As BeforeValueChangeEventHandler
    Public Event AfterValueChange As AfterValueChangeEventHandler

    Protected pChanged As Boolean

    Public Sub New()
        pChanged = False
    End Sub

    Protected pValue As ItemType

    Public Property Value() As ItemType
        Get
            Return pValue
        End Get
        Set(ByVal value As ItemType)
            ' The old value is captured before storing, so AfterValueChange receives the old and
            ' new pair. The stored value is the setter's argument, because ea.NewValue is never
            ' read back.
            Dim currentValue As ItemType = pValue
            Dim ea As StatefulValueEventArgs = New StatefulValueEventArgs(pValue, value)
            RaiseEvent BeforeValueChange(Me, ea)
            If ea.Cancel = False Then
                ' Changed becomes True even when the new value equals the old one.
                pChanged = True
                pValue = value
                ea = New StatefulValueEventArgs(currentValue, pValue)
                RaiseEvent AfterValueChange(Me, ea)
                ' By this point the value is already stored, so the exception does not undo the
                ' change.
                If ea.Cancel Then
                    Throw New Exception( _
                        "Impossibile annullare la modifica del valore in AfterValueChange!")
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Bypasses both events.
    ''' </summary>
    Public Sub InitValue(ByVal Value As ItemType)
        MyClass.pValue = Value
        MyClass.pChanged = False
    End Sub

    Public Property Changed() As Boolean
        Get
            Return pChanged
        End Get
        Set(ByVal value As Boolean)
            pChanged = value
        End Set
    End Property
End Class
