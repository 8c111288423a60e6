' Writes a TableEnumerator's rows to a delimited text file, one line per row. The public fields
' set the layout and are filled by the full constructor. ImportFrom reads them on each call,
' optionally writes a header line, then walks the rows by moving the source's current row and
' reading field values. When RowFormat is set, each line is produced instead by a ParamField whose
' placeholders are filled by the ParamValueRequest handler from the current row. For that reason
' the source is held in CurrentSource for the duration of the call and cleared afterwards.
Imports System.IO
Imports System.Text
Imports ZENMEFEN.Reporting.Classes

Partial Public Class Export
    Public Class CSVFile
        Inherits SpreadsheetFileBase

        Public HeaderText As String = Nothing
        Public RowFormat As String = Nothing
        ''' <summary>
        ''' Lists the column names to keep, and an empty list means all columns. Matching is by
        ''' exact, case-sensitive name, and the output keeps the source's column order, not this
        ''' list's order.
        ''' </summary>
        Public ReadOnly FieldsToExport As New List(Of String)
        Public AddHeaderLine As Boolean
        Enum HeaderColumnTextEnum
            HeaderText
            ColumnName
        End Enum
        ''' <summary>
        ''' Chooses which column text the generated header shows; FieldsToExport is always matched
        ''' against the column name.
        ''' </summary>
        Public HeaderColumnText As HeaderColumnTextEnum = HeaderColumnTextEnum.HeaderText
        ''' <summary>
        ''' Written between fields. StringDelimiters wraps header texts and String values, while
        ''' embedded double quotes in values are doubled whatever delimiter is set.
        ''' </summary>
        Public SeparatorSequence As String = ";"
        Public StringDelimiters As String = """"
        Public AddSeparatorAtEndOfLine As Boolean = False
        Public NewLineSequence As String = vbCrLf

        'Impostati al momento dell'import dell'origine dati.
        Private CurrentSource As TableEnumerator
        'Parametrizzazioni riga
        Private WithEvents RowParamField As ParamField = Nothing

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The array is copied into the list, so later changes to the caller's array have no
        ''' effect. Nothing leaves the list empty, which means every column is exported.
        ''' </summary>
        Public Sub New(Filename As String, AddHeaderLine As Boolean, Optional HeaderText As String = Nothing, Optional RowFormat As String = Nothing,
                       Optional FieldsToExport() As String = Nothing, Optional SeparatorSequence As String = ";", Optional StringDelimiters As String = """",
                       Optional AddSeparatorAtEndOfLine As Boolean = False, Optional NewLineSequence As String = vbCrLf)
            MyBase.new(Filename)
            Me.AddHeaderLine = AddHeaderLine
            Me.HeaderText = HeaderText
            Me.RowFormat = RowFormat
            If FieldsToExport IsNot Nothing Then
                For Each F In FieldsToExport
                    Me.FieldsToExport.Add(F)
                Next
            End If
            Me.SeparatorSequence = SeparatorSequence
            Me.StringDelimiters = StringDelimiters
            Me.AddSeparatorAtEndOfLine = AddSeparatorAtEndOfLine
            Me.NewLineSequence = NewLineSequence
        End Sub

        ''' <summary>
        ''' Title is ignored and the file is always overwritten. Callers that need appending use the
        ''' Boolean overload directly, as Export.ToCSV does.
        ''' </summary>
        Public Overrides Sub ImportFrom(Source As TableEnumerator, Title As String)
            Me.ImportFrom(Source, False)
        End Sub

        ''' <summary>
        ''' Any failure is rethrown as ApplicationException naming the file, with the original
        ''' exception as inner exception. The writer is flushed and closed in either case, so a
        ''' partly written file can remain.
        ''' </summary>
        Public Overloads Sub ImportFrom(Source As TableEnumerator, Append As Boolean)
            Dim SW As StreamWriter = Nothing

            Try
                ' CurrentSource must be set before the first Evaluate, because the request handler
                ' reads field values from it.
                If RowFormat IsNot Nothing Then
                    Me.CurrentSource = Source
                    ' Assigning the WithEvents field attaches RowParamField_ParamValueRequest to
                    ' this parser.
                    RowParamField = New ParamField(RowFormat)
                Else
                    Me.CurrentSource = Nothing
                    RowParamField = Nothing
                End If

                Dim FileEsiste As Boolean
                ' A file of 2 bytes or less, such as one holding only a line break, counts as
                ' absent. Appending to it therefore overwrites it and writes the header.
                FileEsiste = IO.File.Exists(Filename) AndAlso New IO.FileInfo(Filename).Length > 2
                SW = New StreamWriter(Filename, If(Append, FileEsiste, False))

                ' The header is skipped only when really appending to an existing file. With
                ' Append False it is written even over an existing file.
                If AddHeaderLine AndAlso Not (Append And FileEsiste) Then
                    Dim SB As New StringBuilder
                    ' A caller-supplied HeaderText is written as given, with no delimiters or
                    ' column filtering applied.
                    If HeaderText Is Nothing Then
                        'Aggiunge lo header con i nomi delle colonne
                        Dim First As Boolean = True
                        For Each Col In Source.Columns(False)
                            Dim ColText As String = If(Me.HeaderColumnText = HeaderColumnTextEnum.ColumnName, Col.Name, Col.Title)
                            If Me.FieldsToExport.Count = 0 OrElse Me.FieldsToExport.Contains(Col.Name) Then
                                If Not First Then SB.Append(SeparatorSequence)
                                First = False
                                SB.Append(StringDelimiters)
                                SB.Append(ColText)
                                SB.Append(StringDelimiters)
                            End If
                        Next
                    Else
                        SB.Append(HeaderText)
                    End If
                    If Me.AddSeparatorAtEndOfLine Then SB.Append(SeparatorSequence)
                    SB.Append(NewLineSequence)
                    SW.Write(SB.ToString)
                End If

                Dim X As Integer = 0
                ' The row must be selected before Evaluate or FieldValue, because both read the
                ' source's current row.
                For RI = 0 To Source.GetRowCount - 1
                    Source.SetCurrentRowIndex(RI)
                    Dim SB As New StringBuilder
                    ' With RowFormat the whole line comes from the ParamField, so FieldsToExport
                    ' and the per-type formatting below do not apply. The trailing separator and
                    ' newline are still added.
                    If RowParamField IsNot Nothing Then
                        RowParamField.Evaluate()
                        SB.Append(RowParamField.ToString)
                    Else
                        Dim First As Boolean = True
                        For Each Col In Source.Columns(False)
                            If Me.FieldsToExport.Count = 0 OrElse Me.FieldsToExport.Contains(Col.Name) Then
                                If Not First Then SB.Append(SeparatorSequence)
                                First = False
                                ' FieldValue(Integer) finds the column by its position in the
                                ' list. For the enumerators in this library, Col.Index equals that
                                ' position because they build the list in column order.
                                Dim Val As Object = Source.FieldValue(Col.Index)
                                Select Case Col.DataType
                                    Case GetType(String)
                                        SB.Append(StringDelimiters)
                                        ' Embedded double quotes are doubled: the value Ann "Jr"
                                        ' becomes "Ann ""Jr""" with the default delimiters. A
                                        ' Nothing string yields just the two delimiters.
                                        If Val IsNot Nothing Then SB.Append(CStr(Val).Replace("""", """"""))
                                        SB.Append(StringDelimiters)
                                    ' Byte arrays, and image types in the Else branch, give an
                                    ' empty field, but the separator is still written so later
                                    ' fields keep their position.
                                    Case GetType(Byte())
                                    Case Else
                                        If Not Col.DataType.IsSubclassOf(GetType(Drawing.Image)) AndAlso Val IsNot Nothing Then
                                            ' Other values use ToString in the current culture, so
                                            ' a Double 1.5 prints as 1,5 under an Italian culture.
                                            SB.Append(Val.ToString)
                                        End If
                                End Select
                            End If
                        Next
                    End If
                    If Me.AddSeparatorAtEndOfLine Then SB.Append(SeparatorSequence)
                    SB.Append(NewLineSequence)
                    SW.Write(SB.ToString)

                    X += 1
                Next
            Catch ex As Exception
                Throw New ApplicationException("Errore esportazione file CSV """ & Filename & """", ex)
            Finally
                If SW IsNot Nothing Then
                    SW.Flush()
                    SW.Close()
                    SW.Dispose()
                End If
                ' Clearing RowParamField detaches the handler. Both fields are rebuilt on the next
                ' call.
                Me.CurrentSource = Nothing
                RowParamField = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Names the source lacks get no answer, so e.Value stays as the ParamField left it. The
        ''' name lookup ignores case because ColumnsList does.
        ''' </summary>
        Private Sub RowParamField_ParamValueRequest(sender As Object, e As ParamField.ParamValueRequestEventArgs) Handles RowParamField.ParamValueRequest
            If Me.CurrentSource IsNot Nothing AndAlso Me.CurrentSource.ContainsColumn(e.Name) Then e.Value = Me.CurrentSource.FieldValue(e.Name)
        End Sub

        Public Overrides Sub ExportTo(Source As TableEnumerator)
            Throw New NotSupportedException("Non ancora implementato")
        End Sub

        ''' <summary>
        ''' Only clears the layout settings. No file handle is held between calls, because
        ''' ImportFrom closes its own writer.
        ''' </summary>
        Protected Overrides Sub OnDispose(disposing As Boolean)
            'dispose managed state (managed objects).
            Me.HeaderText = Nothing
            Me.RowFormat = Nothing
            Me.FieldsToExport.Clear()
        End Sub
    End Class
End Class
