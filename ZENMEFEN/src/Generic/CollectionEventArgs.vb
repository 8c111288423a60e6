' Event-argument classes for generic collection and dictionary notifications, covering an item, an
' index, a cancel flag, a replacement, a move, a property change and key/value pairs. Each
' index-bearing class inherits its non-index counterpart, passes the shared values through
' MyBase.New and adds only Index. Cancel is a writable field, so a handler can set it and the
' raising code can read it back afterwards. The key/value classes expose ReadOnly fields, while
' the others expose plain mutable fields.
Namespace Generics
Public Class ItemEventArgs(Of T)
    Inherits System.EventArgs
    ''' <summary>
    ''' Public field rather than property, so handlers can read it and also overwrite it.
    ''' </summary>
    Public Item As T
    Public Sub New(ByVal Item As T)
        Me.Item = Item
    End Sub
End Class

Public Class ItemIndexEventArgs(Of T)
    Inherits ItemEventArgs(Of T)
    ''' <summary>
    ''' Position of Item in the collection; no range check is made here.
    ''' </summary>
    Public Index As Integer
    Public Sub New(ByVal Item As T, ByVal Index As Integer)
        MyBase.New(Item)
        Me.Index = Index
    End Sub
End Class

''' <summary>
''' Cancel is this class's own Boolean field, since the class derives from EventArgs and not from
''' CancelEventArgs.
''' </summary>
Public Class ItemCancelEventArgs(Of T)
    Inherits EventArgs
    Public Cancel As Boolean
    Public Item As T
    ''' <summary>
    ''' The caller supplies the initial Cancel value, which is usually False so the operation goes
    ''' ahead unless a handler sets it.
    ''' </summary>
    Public Sub New(ByVal Item As T, ByVal Cancel As Boolean)
        Me.Item = Item
        Me.Cancel = Cancel
    End Sub
End Class

Public Class ItemIndexCancelEventArgs(Of T)
    Inherits ItemCancelEventArgs(Of T)
    Public Index As Integer
    Public Sub New(ByVal Item As T, ByVal Index As Integer, ByVal Cancel As Boolean)
        MyBase.New(Item, Cancel)
        Me.Index = Index
    End Sub
End Class

Public Class ItemSubstituteEventArgs(Of T)
    Inherits EventArgs
    ''' <summary>
    ''' OldItem is the value being replaced and NewItem is the replacement; both share the type T.
    ''' </summary>
    Public OldItem, NewItem As T
    Public Sub New(ByVal OldItem As T, ByVal NewItem As T)
        Me.OldItem = OldItem
        Me.NewItem = NewItem
    End Sub
End Class

Public Class ItemIndexSubstituteEventArgs(Of T)
    Inherits ItemSubstituteEventArgs(Of T)
    Public Index As Integer
    Public Sub New(ByVal OldItem As T, ByVal NewItem As T, ByVal Index As Integer)
        MyBase.New(OldItem, NewItem)
        Me.Index = Index
    End Sub
End Class

Public Class ItemSubstituteCancelEventArgs(Of T)
    Inherits EventArgs
    ''' <summary>
    ''' Same layout as ItemSubstituteEventArgs, plus Cancel, but it is a separate hierarchy and not
    ''' a subclass of it.
    ''' </summary>
    Public OldItem, NewItem As T
    Public Cancel As Boolean
    Public Sub New(ByVal OldItem As T, ByVal NewItem As T, ByVal Cancel As Boolean)
        Me.OldItem = OldItem
        Me.NewItem = NewItem
        Me.Cancel = Cancel
    End Sub
End Class

Public Class ItemIndexSubstituteCancelEventArgs(Of T)
    Inherits ItemSubstituteCancelEventArgs(Of T)
    Public Index As Integer
    Public Sub New(ByVal OldItem As T, ByVal NewItem As T, ByVal Index As Integer, ByVal Cancel As Boolean)
        MyBase.New(OldItem, NewItem, Cancel)
        Me.Index = Index
    End Sub
End Class

Public Class ItemMovedEventArgs(Of T)
    Inherits EventArgs
    Public Item As T
    ''' <summary>
    ''' Both positions are stored as given; for example, moving from 0 to 3 gives OldIndex = 0 and
    ''' NewIndex = 3.
    ''' </summary>
    Public OldIndex, NewIndex As Integer
    Public Sub New(ByVal Item As T, ByVal OldIndex As Integer, ByVal NewIndex As Integer)
        Me.Item = Item
        Me.OldIndex = OldIndex
        Me.NewIndex = NewIndex
    End Sub
End Class

''' <summary>
''' Uses two type parameters so the changed property can have a type other than the item's.
''' </summary>
Public Class ItemPropertyChangeEventArgs(Of ItemType, PropertyType)
    Inherits EventArgs
    Public Item As ItemType
    Public OldValue, NewValue As PropertyType
    Public PropertyName As String
    Public Sub New(ByVal Item As ItemType, ByVal OldValue As PropertyType, ByVal NewValue As PropertyType, ByVal PropertyName As String)
        Me.Item = Item
        Me.OldValue = OldValue
        Me.NewValue = NewValue
        Me.PropertyName = PropertyName
    End Sub
End Class

Public Class KeyValueEventArgs(Of KeyType, ValueType)
    Inherits EventArgs
    ''' <summary>
    ''' ReadOnly fields can be set only in the constructor, so handlers cannot change the key or
    ''' value.
    ''' </summary>
    Public ReadOnly Key As KeyType
    Public ReadOnly Value As ValueType
    Public Sub New(ByVal Key As KeyType, ByVal Value As ValueType)
        Me.Key = Key
        Me.Value = Value
    End Sub
End Class

Public Class KeyValueChangeEventArgs(Of KeyType, ValueType)
    Inherits EventArgs
    Public ReadOnly Key As KeyType
    ''' <summary>
    ''' OldValue and NewValue give a handler both sides of a change for the same Key.
    ''' </summary>
    Public ReadOnly OldValue, NewValue As ValueType
    Public Sub New(ByVal Key As KeyType, ByVal OldValue As ValueType, ByVal NewValue As ValueType)
        Me.Key = Key
        Me.OldValue = OldValue
        Me.NewValue = NewValue
    End Sub
End Class

End Namespace
