Imports OfficeOpenXml

Partial Public Class Export
    Partial Public Class ExcelFile
        ''' <summary>
        ''' Writes the source into one worksheet of a new .xlsx file: a bold header row with the
        ''' titles of the visible columns, then one row per record. Nulls are left empty.
        ''' </summary>
        Public Overrides Sub ImportFrom(Source As TableEnumerator, Title As String)
            If Title Is Nothing Then Title = "Tabella " & Source.Name
            CurrentSource = Source
            ' Sheet names are at most 31 characters, without : \ / ? * [ ].
            For Each Ch In ":\/?*[]"
                Title = Title.Replace(Ch, "_"c)
            Next
            Title = Title.Trim
            If Title.Length > 31 Then Title = Title.Substring(0, 31)

            Dim Cols = (From C In Source.Columns(False) Where C.Visible).ToList
            Using Xls As New ExcelPackage()
                Dim Sheet As ExcelWorksheet = Xls.Workbook.Worksheets.Add(If(Title = "", "Tabella", Title))
                For CI = 0 To Cols.Count - 1
                    Sheet.Cells(1, CI + 1).Value = Cols(CI).Title
                    Sheet.Cells(1, CI + 1).Style.Font.Bold = True
                Next
                For RI = 0 To Source.GetRowCount - 1
                    Source.SetCurrentRowIndex(RI)
                    For CI = 0 To Cols.Count - 1
                        Dim Val As Object = Source.FieldValue(Cols(CI))
                        If Val Is Nothing OrElse TypeOf Val Is DBNull Then Continue For
                        Sheet.Cells(RI + 2, CI + 1).Value = Val
                        If TypeOf Val Is Date Then Sheet.Cells(RI + 2, CI + 1).Style.Numberformat.Format = "dd/mm/yyyy hh:mm:ss"
                    Next
                Next
                Xls.SaveAs(New IO.FileInfo(Filename))
            End Using
        End Sub
    End Class
End Class
