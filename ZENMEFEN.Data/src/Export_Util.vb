' Adapts a DataGridView to TableEnumerator. Rows are the grid's rows minus the trailing new-row
' placeholder. Columns come from the grid's column collection with their header text, visibility
' and value type, plus an alignment taken from the column's default cell style or, failing that,
' from the value type. Values are read raw for text-box and check-box cells and as displayed text
' for other cell types. Row colours come from each row's inherited style.
Partial Public Class Export
    Public Class DataGridViewEnumerator
        Inherits TableEnumerator

        'DataGridView oggetto della conversione dati
        Private DGV As DataGridView
        Private CurrentRow As DataGridViewRow

        Public Sub New(DGV As DataGridView)
            MyBase.New(DGV.Name)
            Me.DGV = DGV
        End Sub

        ''' <summary>
        ''' When the grid lets users add rows, its last row is the uncommitted new row, which is
        ''' excluded: 5 rows with the last one IsNewRow give a count of 4, and an empty grid gives
        ''' 0.
        ''' </summary>
        Protected Overrides Function OnGetRowCount() As Integer
            Dim X As Integer = 0

            If DGV.Rows.Count > 0 Then
                If DGV.Rows(DGV.Rows.Count - 1).IsNewRow Then
                    X = -1
                End If
            End If
            Return DGV.Rows.Count + X
        End Function

        Protected Overrides Sub OnSetCurrentRowIndex(Index As Integer)
            CurrentRow = DGV.Rows(Index)
        End Sub

        Protected Overrides Function OnGetFieldValue(Col As ColumnInfo) As Object
            ' Text-box and check-box cells give the typed Value, so numbers, dates and booleans
            ' keep their type. Other cell types, such as combo boxes, give FormattedValue, the
            ' text the user sees.
            If DGV.Columns(Col.Index).CellType Is GetType(DataGridViewTextBoxCell) OrElse DGV.Columns(Col.Index).CellType Is GetType(DataGridViewCheckBoxCell) Then
                Return CurrentRow.Cells(Col.Index).Value
            Else
                Return CurrentRow.Cells(Col.Index).FormattedValue
            End If
        End Function

        Protected Overrides Function OnGetColumns() As ColumnsList
            Dim List As New ColumnsList
            ' Columns are listed in collection order, not in on-screen DisplayIndex order.
            For Each Col As DataGridViewColumn In DGV.Columns
                Dim DT As Type
                ' Combo-box columns are typed String to match the formatted display text returned
                ' for them.
                If Col.CellType Is GetType(DataGridViewComboBoxCell) Then
                    DT = GetType(String)
                Else
                    DT = Col.ValueType
                End If
                Dim A As ColumnAlign
                ' Only the horizontal part of the alignment is kept; NotSet falls back to the value type.
                If Col.HasDefaultCellStyle AndAlso Col.DefaultCellStyle.Alignment <> DataGridViewContentAlignment.NotSet Then
                    Select Case Col.DefaultCellStyle.Alignment
                        Case DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.BottomCenter, DataGridViewContentAlignment.TopCenter
                            A = ColumnAlign.Center
                        Case DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.BottomLeft, DataGridViewContentAlignment.TopLeft
                            A = ColumnAlign.Left
                        Case DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.BottomRight, DataGridViewContentAlignment.TopRight
                            A = ColumnAlign.Right
                        Case Else ' Or DataGridViewContentAlignment.NotSet
                            A = ColumnAlign.Left
                    End Select
                Else
                    ' Without an alignment, integer types align right and everything else aligns left.
                    Select Case If(DT Is Nothing, "", DT.ToString)
                        Case "System.Int16"
                            A = ColumnAlign.Right
                        Case "System.Int32"
                            A = ColumnAlign.Right
                        Case "System.Int64"
                            A = ColumnAlign.Right
                        Case "System.Byte"
                            A = ColumnAlign.Right
                        Case "System.UInt16"
                            A = ColumnAlign.Right
                        Case "System.UInt32"
                            A = ColumnAlign.Right
                        Case "System.UInt64"
                            A = ColumnAlign.Right
                        Case "System.SByte"
                            A = ColumnAlign.Right
                        Case Else
                            A = ColumnAlign.Left
                    End Select
                End If
                List.Add(New ColumnInfo(Col.Name, Col.Index, Col.HeaderText, Col.Visible, DT, A))
            Next
            Return List
        End Function

        Protected Overrides Sub OnSetFieldValue(Col As ColumnInfo, Value As Object)
            ' DBNull is stored as Nothing, the reverse of the mapping in DataTableEnumerator.
            If Value Is DBNull.Value Then Value = Nothing
            CurrentRow.Cells(Col.Index).Value = Value
        End Sub

        Protected Overrides Function OnGetRowBackgroundColor() As Color
            ' InheritedStyle gives the colour the row actually shows, including colours inherited
            ' from the grid's default styles.
            Return CurrentRow.InheritedStyle.BackColor
        End Function

        Protected Overrides Function OnGetRowForegroundColor() As Color
            Return CurrentRow.InheritedStyle.ForeColor
        End Function
    End Class
End Class
