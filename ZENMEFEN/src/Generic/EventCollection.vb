Imports System.Collections.ObjectModel

Namespace Generics
    ''' <summary>
    ''' Collection that raises an event for every insertion, removal, replacement and clear.
    ''' </summary>
    Public Class EventCollection(Of T)
        Inherits Collection(Of T)

        Public Event Inserted(ByVal sender As Object, ByVal e As ItemIndexEventArgs(Of T))
        Public Event Removed(ByVal sender As Object, ByVal e As ItemIndexEventArgs(Of T))
        Public Event ItemChanged(ByVal sender As Object, ByVal e As ItemIndexSubstituteEventArgs(Of T))
        Public Event Cleared(ByVal sender As Object, ByVal e As EventArgs)

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As T)
            MyBase.InsertItem(index, item)
            RaiseEvent Inserted(Me, New ItemIndexEventArgs(Of T)(item, index))
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Dim item As T = Me(index)
            MyBase.RemoveItem(index)
            RaiseEvent Removed(Me, New ItemIndexEventArgs(Of T)(item, index))
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As T)
            Dim OldItem As T = Me(index)
            MyBase.SetItem(index, item)
            RaiseEvent ItemChanged(Me, New ItemIndexSubstituteEventArgs(Of T)(OldItem, item, index))
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            RaiseEvent Cleared(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace
