' Writes a TableEnumerator as an XML Spreadsheet (SpreadsheetML) file built by hand as a stream of
' tags. The file holds a header taken from the resources, then a worksheet with a bold header row
' of visible column titles, then one row per source row with cells typed by the column's DataType.
' Long tables continue on further worksheets named after the first one. Reading a file back throws
' NotSupportedException.
Imports System.IO

Partial Public Class Export
    Public Class XMLSpreadsheetFile
        Inherits SpreadsheetFileBase

        'Impostati al momento dell'import dell'origine dati.
        Private CurrentSource As TableEnumerator

        Public Sub New()
        End Sub

        Public Sub New(Filename As String)
            MyBase.New(Filename)
        End Sub

        Public Overrides Sub ImportFrom(Source As TableEnumerator, Title As String)
            ' A Nothing title becomes "Tabella " followed by the source name. & and < are escaped
            ' here, and double quotes are replaced by apostrophes where the title goes into the
            ' ss:Name attribute.
            If Title Is Nothing Then Title = "Tabella " & Source.Name
            Title = Title.Replace("&", "&amp;").Replace("<", "&lt;")
            ' The StreamWriter creates or overwrites the file. The Finally block closes it even
            ' when writing fails, which can leave a partial file.
            Dim SW As New StreamWriter(Me.Filename)
            Try

            Dim RowCount As Integer = 0
            Dim PageNum As Integer = 1

            Dim Val As Object
            ' Written verbatim before the first worksheet. The closing </Workbook> at the end
            ' pairs with the Workbook element this header opens.
            SW.Write(My.Resources.ExcelXMLHeader)
            SW.Write("<Worksheet ss:Name=""" & Title.Replace("""", "'") & """>")
            SW.Write("<Table>")

            'Intestazione colonne
            SW.Write("<Row>")
            ' The header row lists every visible column, using its title.
            For Each Col In Source.Columns(False)
                If Not Col.Visible Then Continue For
                SW.Write("<Cell ss:StyleID=""BoldColumn""><Data ss:Type=""String"">")
                ' Concatenating with "" turns a Nothing title into an empty cell instead of
                ' throwing.
                SW.Write(("" & Col.Title).Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;"))
                SW.Write("</Data></Cell>")
            Next
            SW.Write("</Row>")

            For RI = 0 To Source.GetRowCount - 1
                RowCount += 1
                Source.SetCurrentRowIndex(RI)
                ' RowCount is incremented before this test. The first sheet therefore holds 63,999
                ' data rows below its header, and each later sheet holds 64,000. Continuation
                ' sheets are named Title (2), Title (3) and so on, and they have no header row.
                If RowCount = 64000 Then
                    ' it’s impossible to fit this data in 1Excel sheet
                    RowCount = 0
                    PageNum += 1
                    SW.Write("</Table>")
                    SW.Write(" </Worksheet>")
                    SW.Write("<Worksheet ss:Name=""" & Title.Replace("""", "'") & " (" & PageNum & ")""" & ">")
                    SW.Write("<Table>")
                End If
                SW.Write("<Row>")
                ' Only visible columns are written, in the same order as the header, so cells line
                ' up with their titles.
                For Each C In Source.Columns(False)
                    If C.Visible Then
                        Val = Source.FieldValue(C)
                        If Val IsNot Nothing AndAlso Not TypeOf Val Is DBNull Then
                            ' A column with no DataType is treated as String.
                            Select Case If(C.DataType Is Nothing, "System.String", C.DataType.ToString)
                                Case "System.DateTime", "System.Date"
                                    ' The text has the form yyyy-MM-ddTHH:mm:ss, with each part
                                    ' after the year zero-padded, so a time of 9:5:3 becomes
                                    ' 09:05:03. Milliseconds are always written as .000.
                                    Dim D As Date = CDate(Val)
                                    Dim DtoS As String = ""
                                    DtoS = (D.Year).ToString & "-" & IIf(D.Month < 10, "0" & (D.Month).ToString, (D.Month).ToString) & "-" & IIf(D.Day < 10, "0" & (D.Day).ToString, (D.Day).ToString) &
                                           "T" & IIf(D.Hour < 10, "0" & (D.Hour).ToString, (D.Hour).ToString) & ":" & IIf(D.Minute < 10, "0" & (D.Minute).ToString, (D.Minute).ToString) &
                                           ":" & IIf(D.Second < 10, "0" & (D.Second).ToString, (D.Second).ToString) & ".000"
                                    SW.Write("<Cell ss:StyleID=""DateLiteral""><Data ss:Type=""DateTime"">")
                                    SW.Write(DtoS)
                                    SW.Write("</Data></Cell>")
                                ' Booleans are written as the text True or False in a string cell,
                                ' not as an Excel boolean.
                                Case "System.Boolean"
                                    SW.Write("<Cell ss:StyleID=""StringLiteral""><Data ss:Type=""String"">")
                                    SW.Write(Val.ToString)
                                    SW.Write("</Data></Cell>")
                                Case "System.Int16", "System.Int32", "System.Int64", "System.Byte", "System.UInt16", "System.UInt32",
                                     "System.UInt64", "System.SByte"
                                    SW.Write("<Cell ss:StyleID=""Integer""><Data ss:Type=""Number"">")
                                    SW.Write(Val.ToString)
                                    SW.Write("</Data></Cell>")
                                Case "System.Decimal", "System.Double", "System.Single"
                                    SW.Write("<Cell ss:StyleID=""Decimal""><Data ss:Type=""Number"">")
                                    ' The invariant culture keeps a point as the decimal
                                    ' separator, so 1234.5 is written as 1234.5 even under an
                                    ' Italian culture, where ToString would give 1234,5.
                                    SW.Write(Convert.ToString(Val, Globalization.CultureInfo.InvariantCulture))
                                    SW.Write("</Data></Cell>")
                                Case "System.DBNull"
                                    SW.Write("<Cell ss:StyleID=""StringLiteral""><Data ss:Type=""String""></Data></Cell>")
                                Case Else
                                    ' Strings are trimmed, and &, > and < are escaped. Other
                                    ' types, such as Guid or TimeSpan, also reach this branch
                                    ' through ToString.
                                    Dim S As String = Val.ToString
                                    S = S.Trim
                                    S = S.Replace("&", "&amp;")
                                    S = S.Replace(">", "&gt;")
                                    S = S.Replace("<", "&lt;")
                                    SW.Write("<Cell ss:StyleID=""StringLiteral""><Data ss:Type=""String"">")
                                    SW.Write(S)
                                    SW.Write("</Data></Cell>")
                            End Select
                        Else
                            ' Nothing and DBNull both become an empty string cell, so later cells
                            ' keep their column position.
                            SW.Write("<Cell ss:StyleID=""StringLiteral""><Data ss:Type=""String""></Data></Cell>")
                        End If
                    End If
                Next
                SW.Write("</Row>")
            Next

            SW.Write("</Table>")
            SW.Write(" </Worksheet>")
            SW.Write("</Workbook>")

            Finally
            SW.Close()
            End Try
        End Sub

        Public Overrides Sub ExportTo(Source As TableEnumerator)
            Throw New NotSupportedException("Non ancora implementato")
        End Sub

        Protected Overrides Sub OnDispose(disposing As Boolean)
        End Sub
    End Class
End Class
