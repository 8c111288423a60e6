' Exports a ListView's header and rows to a semicolon-separated file while a wait dialog shows
' progress and offers cancellation, then optionally offers to open the result. ExportListView
' walks the columns once for the header and then once per row, passing each cell through CsvField,
' which picks bare or quoted output from the column's alignment. The writer is opened inside the
' first Try, so a failure to create the file ends in the Catch, and the Finally block closes it
' whenever it was opened, including on cancel.
Imports System.Text
Imports ZENMEFEN.WinForms.Dialogs

Module CSVExport

    ''' <summary>
    ''' Writes the header and every row to a semicolon-separated file, overwriting any existing
    ''' file. Right-aligned columns are written bare unless they hold a semicolon or a double quote,
    ''' and all others are wrapped in double quotes, with embedded double quotes doubled.
    ''' Returns False on error or cancel, and True once the file is written, even if opening it
    ''' afterwards fails.
    ''' </summary>
    Public Function ExportListView(Source As ListView, Filename As String, ExportAll As Boolean, AskToOpen As Boolean) As Boolean
        Dim LogFile As System.IO.StreamWriter = Nothing
        Dim RowData As New System.Text.StringBuilder

        Dim SourceItem As ListViewItem
        ' Millisecond stamp of the last dialog refresh, used to limit progress updates to roughly
        ' one every 50 ms.
        Dim pLastUpdateTime As Integer = 0

        Dim RecordsCount As Integer
        Dim stw As New Stopwatch

        Try
            stw.Start()

            ' In virtual mode the row count comes from VirtualListSize, and Source.Items(RecNo)
            ' below raises RetrieveVirtualItem to obtain each row.
            RecordsCount = If(Source.VirtualMode, Source.VirtualListSize, Source.Items.Count)

            'Create the stream and begin the copy
            Using WaitDlg As New WaitDialog(MainFrm)
                WaitDlg.Title = "Esportazione in corso..."
                WaitDlg.Status = "Esportazione file in corso..."
                WaitDlg.Show()
                WaitDlg.ProgressMax = RecordsCount

                LogFile = New System.IO.StreamWriter(Filename, False)

                'Write columns names on first row
                For Each HeadCol As ColumnHeader In Source.Columns
                    ' Column 0 gets no leading separator, so a row of three columns becomes a;b;c
                    ' with no trailing semicolon.
                    If HeadCol.Index > 0 Then
                        RowData.Append(";")
                    End If
                    If HeadCol.TextAlign = HorizontalAlignment.Right Then
                        RowData.Append(CsvField(HeadCol.Text, True))
                    Else
                        RowData.Append(CsvField(HeadCol.Text, False))
                    End If
                Next
                LogFile.WriteLine(RowData.ToString)

                'Write the records
                For RecNo As Integer = 0 To RecordsCount - 1
                    ' With the last refresh at 60 ms and 120 ms elapsed, 120 - 60 = 60 > 50, so
                    ' the dialog is refreshed on this row.
                    If stw.ElapsedMilliseconds - pLastUpdateTime > 50 Then
                        WaitDlg.Progress = RecNo
                        WaitDlg.Status = String.Format("Esportazione record {0:N0} di {1:N0}", RecNo, RecordsCount)
                        pLastUpdateTime = CInt(stw.ElapsedMilliseconds)
                        ' DoEvents lets the dialog repaint and register a Cancel click; returning
                        ' False here still runs the Finally block, so the partial file is closed.
                        Application.DoEvents()
                        If WaitDlg.Cancelled Then Return False
                    End If

                    SourceItem = Source.Items(RecNo)

                    ' The builder is reused, so it must be emptied or each line would also contain
                    ' the header and all previous rows.
                    RowData.Clear()

                    For Each HeadCol As ColumnHeader In Source.Columns
                        If HeadCol.Index > 0 Then
                            RowData.Append(";")
                        End If
                        If HeadCol.TextAlign = HorizontalAlignment.Right Then
                            ' SubItems(0) is the item's own text, so a column's Index maps
                            ' directly to its subitem.
                            RowData.Append(CsvField(SourceItem.SubItems(HeadCol.Index).Text, True))
                        Else
                            RowData.Append(CsvField(SourceItem.SubItems(HeadCol.Index).Text, False))
                        End If
                    Next
                    LogFile.WriteLine(RowData.ToString)

                Next

                WaitDlg.ProgressEnd()
            End Using

        Catch ex As Exception
            ElabEx(ex, "Errore esportazione nel file " & Filename)
            Return False

        Finally
            DM.CloseConnection()
            If LogFile IsNot Nothing Then
                LogFile.Flush()
                LogFile.Close()
                LogFile.Dispose()
                LogFile = Nothing
            End If

        End Try

        Try
            ' This is a separate Try, so a failure while asking or opening is reported, but the
            ' export still counts as successful.
            If AskToOpen AndAlso MessageBox.Show("Il file è stato correttamente esportato. Si desidera aprirlo ora?", "Aprire file esportato?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                Process.Start(Filename)
            End If
        Catch ex As Exception
            ElabEx(ex, "Errore apertura del file " & Filename)
            Return True

        End Try

        Return True

    End Function

    Private Function CsvField(Text As String, Bare As Boolean) As String
        If Text Is Nothing Then Text = ""
        ' Bare text such as 1,5 is returned as is, while a;b becomes "a;b"; text that is not bare,
        ' such as say "hi", becomes "say ""hi""".
        If Bare AndAlso Text.IndexOfAny({";"c, """"c}) < 0 Then Return Text
        Return """" & Text.Replace("""", """""") & """"
    End Function

End Module
