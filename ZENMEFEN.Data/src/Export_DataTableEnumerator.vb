' Adapts a DataTable to TableEnumerator. The row count and current row come straight from the Rows
' collection, and each DataColumn becomes a column that uses Caption as its title and is always
' visible. DBNull is turned into Nothing on read and back into DBNull on write, so writers only
' need to test for Nothing. Only the integer types are right-aligned; Decimal, Double and dates
' fall to left alignment.
Partial Public Class Export
    Public Class DataTableEnumerator
        Inherits TableEnumerator

        'DataTable oggetto della conversione dati
        Private DT As DataTable
        Private CurrentRow As DataRow

        Public Sub New(DT As DataTable)
            MyBase.New(DT.TableName)
            Me.DT = DT
        End Sub

        Protected Overrides Function OnGetRowCount() As Integer
            Return DT.Rows.Count
        End Function

        Protected Overrides Sub OnSetCurrentRowIndex(Index As Integer)
            CurrentRow = DT.Rows(Index)
        End Sub

        Protected Overrides Function OnGetColumns() As ColumnsList
            Dim List As New ColumnsList
            Dim I As Integer = 0
            For Each Col As DataColumn In DT.Columns
                Dim A As ColumnAlign
                Select Case Col.DataType.ToString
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
                List.Add(New ColumnInfo(Col.ColumnName, I, Col.Caption, True, Col.DataType, A))
                I += 1
            Next
            Return List
        End Function

        Protected Overrides Function OnGetFieldValue(Col As ColumnInfo) As Object
            ' Reading the current version of a deleted row throws, so deleted rows are read from
            ' their original version. This lets a table with pending deletions still be exported.
            Dim X As Object = CurrentRow(Col.Index, If(CurrentRow.RowState = DataRowState.Deleted, DataRowVersion.Original, DataRowVersion.Default))
            If X IsNot DBNull.Value Then Return X Else Return Nothing
        End Function

        Protected Overrides Sub OnSetFieldValue(Col As ColumnInfo, Value As Object)
            If Value Is Nothing Then Value = DBNull.Value
            CurrentRow(Col.Index) = Value
        End Sub
    End Class
End Class
