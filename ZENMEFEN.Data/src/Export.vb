' Static entry points that write a ListView, DataGridView or DataTable to a spreadsheet-style
' file. Each source is first wrapped in a TableEnumerator by GetTableEnumerator, and each writer
' reads only that wrapper. Std drives the interactive path: a save dialog, then ToFile, which
' picks the writer from the file extension, then a prompt to open the result. ToExcel,
' ToXMLSpreadsheet and ToCSV skip the extension check and force one format, and only ToCSV exposes
' the CSV options and appending. Dialog and prompt texts follow the two-letter language of the
' current culture: Italian, Spanish, or English for any other language.
Imports System.IO
Imports ZENMEFEN.Reporting.Classes

Partial Public Class Export
    ''' <summary>
    ''' Wraps the ListView and hands off to the TableEnumerator overload. The DataGridView and
    ''' DataTable overloads below do the same.
    ''' </summary>
    Public Shared Function Std(LV As ListView, Optional Owner As IWin32Window = Nothing, Optional DlgTitle As String = Nothing, Optional SpreadsheetTitle As String = Nothing) As Boolean
        Dim D As TableEnumerator = TableEnumerator.GetTableEnumerator(LV)
        Return Std(D, Owner, DlgTitle, SpreadsheetTitle)
    End Function

    Public Shared Function Std(Table As DataGridView, Optional Owner As IWin32Window = Nothing, Optional DlgTitle As String = Nothing, Optional SpreadsheetTitle As String = Nothing) As Boolean
        Dim D As TableEnumerator = TableEnumerator.GetTableEnumerator(Table)
        Return Std(D, Owner, DlgTitle, SpreadsheetTitle)
    End Function

    Public Shared Function Std(Table As DataTable, Optional Owner As IWin32Window = Nothing, Optional DlgTitle As String = Nothing, Optional SpreadsheetTitle As String = Nothing) As Boolean
        Dim D As TableEnumerator = TableEnumerator.GetTableEnumerator(Table)
        Return Std(D, Owner, DlgTitle, SpreadsheetTitle)
    End Function

    ''' <summary>
    ''' Returns False only when the save dialog is cancelled. Once a file is chosen, it is written
    ''' and True is returned whatever the user answers to the open prompt. Exceptions from writing
    ''' propagate, so no prompt appears after a failed write.
    ''' </summary>
    Public Shared Function Std(Source As TableEnumerator, Optional Owner As IWin32Window = Nothing, Optional DlgTitle As String = Nothing, Optional SpreadsheetTitle As String = Nothing) As Boolean
        'Mostra dialog salvataggio file
        Dim Filename As String = Nothing
        ' Filename is filled in by reference only when the dialog returns OK.
        If ShowSaveFileDialog(Filename, Owner, DlgTitle) Then
            ToFile(Source, Filename, SpreadsheetTitle)
            RequestToOpen(Filename, Owner)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The filter entries are in the same order in every language (xlsx, xml, csv), so xlsx is the
    ''' initially selected type. A caller-supplied Title is kept, and only Nothing is replaced by
    ''' the localized default. Filename is left untouched on cancel.
    ''' </summary>
    Public Shared Function ShowSaveFileDialog(ByRef Filename As String, Optional Owner As IWin32Window = Nothing, Optional Title As String = Nothing) As Boolean
        Using SFDlg As New SaveFileDialog
            ' Matching on the two-letter code means regional cultures such as it-CH or es-MX also
            ' get the translated texts.
            Select Case Globalization.CultureInfo.CurrentCulture.TwoLetterISOLanguageName
                Case "it"
                    SFDlg.Filter = "File di Excel 2007 o successivo|*.xlsx|Microsoft Office XML|*.xml|File di testo con separatori|*.csv"
                    If Title Is Nothing Then Title = "Esporta tabella..."
                Case "es"
                    SFDlg.Filter = "Archivo de Excel 2007 o posterior|*.xlsx|XML de Microsoft Office|*.xml|archivo de texto con separadores|*.csv"
                    If Title Is Nothing Then Title = "Exportación tabla..."
                Case Else
                    SFDlg.Filter = "Excel 2007 or newer file|*.xlsx|Microsoft Office XML|*.xml|Text file with separators|*.csv"
                    If Title Is Nothing Then Title = "Table export..."
            End Select
            SFDlg.Title = Title
            If SFDlg.ShowDialog(Owner) = DialogResult.OK Then
                Filename = SFDlg.FileName
                Return True
            Else
                Return False
            End If
        End Using
    End Function

    ''' <summary>
    ''' Returns True only when the user answers Yes and the file has been handed to Process.Start,
    ''' which opens it with whatever program the system associates with its extension.
    ''' </summary>
    Public Shared Function RequestToOpen(Filename As String, Optional Owner As IWin32Window = Nothing) As Boolean
        Dim R As DialogResult
        Select Case Globalization.CultureInfo.CurrentCulture.TwoLetterISOLanguageName
            Case "it"
                R = MessageBox.Show(Owner, "Vuoi aprire il file esportato?", "Aprire file esportato?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            Case "es"
                R = MessageBox.Show(Owner, "¿Quieres abrir el archivo exportado?", "¿Abrir el archivo exportado?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            Case Else
                R = MessageBox.Show(Owner, "Do you want to open the exported file?", "Open exported file?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        End Select
        If R = DialogResult.Yes Then
            System.Diagnostics.Process.Start(Filename)
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Sub ToFile(Table As DataTable, Filename As String, Optional Title As String = Nothing)
        Dim Source As TableEnumerator = TableEnumerator.GetTableEnumerator(Table)
        ToFile(Source, Filename, Title)
    End Sub

    Public Shared Sub ToFile(Table As DataGridView, Filename As String, Optional Title As String = Nothing)
        Dim Source As TableEnumerator = TableEnumerator.GetTableEnumerator(Table)
        ToFile(Source, Filename, Title)
    End Sub

    Public Shared Sub ToFile(LV As ListView, Filename As String, Optional Title As String = Nothing)
        Dim Source As TableEnumerator = TableEnumerator.GetTableEnumerator(LV)
        ToFile(Source, Filename, Title)
    End Sub

    ''' <summary>
    ''' The writer is disposed as soon as ImportFrom returns or throws. Title is passed to the
    ''' chosen writer, and the CSV writer ignores it.
    ''' </summary>
    Public Shared Sub ToFile(source As TableEnumerator, Filename As String, Optional Title As String = Nothing)
        Using SSF As SpreadsheetFileBase = GetSpreadsheetFile(Filename)
            SSF.ImportFrom(source, Title)
        End Using
    End Sub

    ''' <summary>
    ''' The extension is compared without its dot and in lower case, so "Report.XLSX" maps to
    ''' ExcelFile. No extension, or any other extension, throws ApplicationException before anything
    ''' is written. A CSV built here always gets a header line and the CSVFile defaults: ";"
    ''' separator, double-quote delimiters, no trailing separator, CRLF.
    ''' </summary>
    Private Shared Function GetSpreadsheetFile(Filename As String) As SpreadsheetFileBase
        Select Case IO.Path.GetExtension(Filename).Replace(".", "").ToLower
            Case "csv"
                Return New CSVFile(Filename, True)
            Case "xml"
                Return New XMLSpreadsheetFile(Filename)
            Case "xlsx"
                Return New ExcelFile(Filename)
            Case Else
                Throw New ApplicationException("Tipo di file non previsto: " & IO.Path.GetExtension(Filename))
        End Select
    End Function

    Public Shared Sub ToExcel(Table As DataTable, Filename As String, Optional Title As String = Nothing)
        Dim Source As TableEnumerator = TableEnumerator.GetTableEnumerator(Table)
        ToExcel(Source, Filename, Title)
    End Sub

    Public Shared Sub ToExcel(Table As DataGridView, Filename As String, Optional Title As String = Nothing)
        Dim Source As TableEnumerator = TableEnumerator.GetTableEnumerator(Table)
        ToExcel(Source, Filename, Title)
    End Sub

    Public Shared Sub ToExcel(ListView As ListView, Filename As String, Optional Title As String = Nothing)
        Dim Source As TableEnumerator = TableEnumerator.GetTableEnumerator(ListView)
        ToExcel(Source, Filename, Title)
    End Sub

    ''' <summary>
    ''' Always writes the xlsx format, whatever the extension of Filename.
    ''' </summary>
    Public Shared Sub ToExcel(Source As TableEnumerator, Filename As String, Optional Title As String = Nothing)
        Using XLF As New ExcelFile(Filename)
            XLF.ImportFrom(Source, Title)
        End Using
    End Sub

    Public Shared Sub ToXMLSpreadsheet(Table As DataTable, Filename As String, Optional Title As String = Nothing)
        Dim Source As TableEnumerator = TableEnumerator.GetTableEnumerator(Table)
        ToXMLSpreadsheet(Source, Filename, Title)
    End Sub

    Public Shared Sub ToXMLSpreadsheet(Table As DataGridView, Filename As String, Optional Title As String = Nothing)
        Dim Source As TableEnumerator = TableEnumerator.GetTableEnumerator(Table)
        ToXMLSpreadsheet(Source, Filename, Title)
    End Sub

    Public Shared Sub ToXMLSpreadsheet(ListView As ListView, Filename As String, Optional Title As String = Nothing)
        Dim Source As TableEnumerator = TableEnumerator.GetTableEnumerator(ListView)
        ToXMLSpreadsheet(Source, Filename, Title)
    End Sub

    ''' <summary>
    ''' Always writes the XML Spreadsheet format, whatever the extension of Filename.
    ''' </summary>
    Public Shared Sub ToXMLSpreadsheet(Source As TableEnumerator, Filename As String, Optional Title As String = Nothing)
        Using XSF As New XMLSpreadsheetFile(Filename)
            XSF.ImportFrom(Source, Title)
        End Using
    End Sub

    ''' <summary>
    ''' Unlike ToFile, this path passes Append to the CSV writer, so rows can be added to an
    ''' existing file; in that case the header line is skipped. A FieldsToExport of Nothing exports
    ''' every column. The DataGridView and ListView overloads below take the same options.
    ''' </summary>
    Public Shared Sub ToCSV(Table As DataTable, Filename As String, Append As Boolean, AddHeaderLine As Boolean, Optional HeaderText As String = Nothing, Optional RowFormat As String = Nothing,
                            Optional FieldsToExport() As String = Nothing, Optional SeparatorSequence As String = ";", Optional StringDelimiters As String = """",
                            Optional AddSeparatorAtEndOfLine As Boolean = False, Optional NewLineSequence As String = vbCrLf)
        Using CSVF As CSVFile = New CSVFile(Filename, AddHeaderLine, HeaderText, RowFormat, FieldsToExport, SeparatorSequence, StringDelimiters, AddSeparatorAtEndOfLine, NewLineSequence)
            CSVF.ImportFrom(TableEnumerator.GetTableEnumerator(Table), Append)
        End Using
    End Sub

    Public Shared Sub ToCSV(Table As DataGridView, Filename As String, Append As Boolean, AddHeaderLine As Boolean, Optional HeaderText As String = Nothing, Optional RowFormat As String = Nothing,
                            Optional FieldsToExport() As String = Nothing, Optional SeparatorSequence As String = ";", Optional StringDelimiters As String = """",
                            Optional AddSeparatorAtEndOfLine As Boolean = False, Optional NewLineSequence As String = vbCrLf)
        Using CSVF As CSVFile = New CSVFile(Filename, AddHeaderLine, HeaderText, RowFormat, FieldsToExport, SeparatorSequence, StringDelimiters, AddSeparatorAtEndOfLine, NewLineSequence)
            CSVF.ImportFrom(TableEnumerator.GetTableEnumerator(Table), Append)
        End Using
    End Sub

    Public Shared Sub ToCSV(ListView As ListView, Filename As String, Append As Boolean, AddHeaderLine As Boolean, Optional HeaderText As String = Nothing, Optional RowFormat As String = Nothing,
                            Optional FieldsToExport() As String = Nothing, Optional SeparatorSequence As String = ";", Optional StringDelimiters As String = """",
                            Optional AddSeparatorAtEndOfLine As Boolean = False, Optional NewLineSequence As String = vbCrLf)
        Using CSVF As CSVFile = New CSVFile(Filename, AddHeaderLine, HeaderText, RowFormat, FieldsToExport, SeparatorSequence, StringDelimiters, AddSeparatorAtEndOfLine, NewLineSequence)
            CSVF.ImportFrom(TableEnumerator.GetTableEnumerator(ListView), Append)
        End Using
    End Sub
End Class
