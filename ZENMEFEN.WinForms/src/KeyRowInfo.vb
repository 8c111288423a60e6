' Holds a row of keys as a collection that copies its Keyboard reference into every key that is
' added, replaced or already held, and sums the key widths.
Imports System.Collections.ObjectModel

Public Class KeyRowInfo
    Inherits Collection(Of KeyInfo)

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As KeyInfo)
        MyBase.InsertItem(index, item)
        ' Assigned after the base insert, so a key added to a row without a keyboard gets Nothing;
        ' removing a key leaves its reference as it was.
        item.Keyboard = Keyboard
    End Sub

    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As KeyInfo)
        MyBase.SetItem(index, item)
        item.Keyboard = Keyboard
    End Sub

    Private pKeyboard As KeyboardControl
    Public Property Keyboard() As KeyboardControl
        Get
            Return pKeyboard
        End Get
        Set(ByVal value As KeyboardControl)
            pKeyboard = value
            ' Propago l'impostazione
            For Each key In Me
                key.Keyboard = value
            Next
        End Set
    End Property

    Public ReadOnly Property TotalWidth() As Single
        Get
            ' Starts at 0, so an empty row reports a width of 0.
            Dim Width As Single
            For Each Key In Me
                Width += Key.Width
            Next
            Return Width
        End Get
    End Property
End Class
