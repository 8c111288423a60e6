''' <summary>
''' Selection helpers for a ListView in virtual mode, whose items exist only when asked for: the
''' selection is set by index, so no item is retrieved where the list can do without.
''' </summary>
Friend Module VirtualListBox

    Public Sub SelectAllItems(LV As ListView)
        LV.BeginUpdate()
        Try
            For I As Integer = 0 To If(LV.VirtualMode, LV.VirtualListSize, LV.Items.Count) - 1
                LV.SelectedIndices.Add(I)
            Next
        Finally
            LV.EndUpdate()
        End Try
    End Sub

    Public Sub DeselectAllItems(LV As ListView)
        LV.SelectedIndices.Clear()
    End Sub

End Module
