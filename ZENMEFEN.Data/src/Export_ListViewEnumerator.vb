' Adapts a ListView to TableEnumerator. Each item is a row, and each column header is a column
' whose value is the text of the matching subitem, so every value is a String typed column. The
' table name is the control's Name. Row colours are the item's own BackColor and ForeColor instead
' of the system defaults. Writing a value replaces the subitem text, with Nothing stored as an
' empty string.
Partial Public Class Export
    Public Class ListViewEnumerator
        Inherits TableEnumerator

        'ListView oggetto della conversione dati
        Private LV As ListView
        Private CurrentRow As ListViewItem

        Public Sub New(LV As ListView)
            MyBase.New(LV.Name)
            Me.LV = LV
        End Sub

        Protected Overrides Function OnGetRowCount() As Integer
            Return LV.Items.Count
        End Function

        Protected Overrides Sub OnSetCurrentRowIndex(Index As Integer)
            CurrentRow = LV.Items(Index)
        End Sub

        Protected Overrides Function OnGetColumns() As ColumnsList
            Dim List As New ColumnsList
            For Each Col As ColumnHeader In LV.Columns
                Dim A As ColumnAlign
                ' Only the header's text alignment is mapped; any alignment other than Right or
                ' Center becomes Left.
                Select Case Col.TextAlign
                    Case HorizontalAlignment.Right
                        A = ColumnAlign.Right
                    Case HorizontalAlignment.Center
                        A = ColumnAlign.Center
                    Case Else
                        A = ColumnAlign.Left
                End Select
                ' All columns are typed String because the values are subitem texts. Unnamed
                ' columns get "Col" plus DisplayIndex, so the first one shown becomes Col0.
                ' Index, not DisplayIndex, is the SubItems index read below.
                List.Add(New ColumnInfo(If(Col.Name = "", "Col" & Col.DisplayIndex, Col.Name), Col.Index, Col.Text, True, GetType(String), A))
            Next
            Return List
        End Function

        Protected Overrides Function OnGetFieldValue(Col As ColumnInfo) As Object
            ' SubItems(0) is the item's own text, so the first column maps to the item label.
            Return CurrentRow.SubItems(Col.Index).Text
        End Function

        Protected Overrides Sub OnSetFieldValue(Col As ColumnInfo, Value As Object)
            CurrentRow.SubItems(Col.Index).Text = CStr(If(Value, ""))
        End Sub

        Protected Overrides Function OnGetRowBackgroundColor() As Color
            Return CurrentRow.BackColor
        End Function

        Protected Overrides Function OnGetRowForegroundColor() As Color
            Return CurrentRow.ForeColor
        End Function
    End Class
End Class
