' Holds the list of keyboard rows and applies the same Keyboard propagation one level up. Setting
' it here passes it to every row, each row passes it to every key, and rows inserted later inherit
' the current value. GetRowMaxWidth reports the TotalWidth of the widest row.
Imports System.Collections.ObjectModel

Public Class KeyRowsCollection
    Inherits Collection(Of KeyRowInfo)

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As KeyRowInfo)
        MyBase.InsertItem(index, item)
        item.Keyboard = Keyboard
    End Sub

    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As KeyRowInfo)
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
            For Each row In Me
                row.Keyboard = value
            Next
        End Set
    End Property

    ' Calcola la larghezza del rigo più lungo in punti
    Public ReadOnly Property GetRowMaxWidth() As Single
        Get
            ' Starting at 0 means an empty collection, or rows whose widths are all zero or
            ' negative, yields 0.
            Dim Width As Single = 0
            For Each Row In Me
                If Row.TotalWidth > Width Then
                    Width = Row.TotalWidth
                End If
            Next
            Return Width
        End Get
    End Property
End Class
