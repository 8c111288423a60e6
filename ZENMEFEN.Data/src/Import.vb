' Reads CSV or .xlsx spreadsheets into a DataTable shaped by a saved import definition, then hands
' each row to event handlers so the caller can import it. GetSpreadsheetFile picks a reader by
' extension. Each reader fills in the abstract SpreadsheetFileBase steps (start read, next record,
' column count, field value, end read), which ExportToDataTable and GetPreviewDataTable drive in
' that order. ImportDefinition loads and saves an INI file of FieldDefinition entries that decide
' the source column or fixed value, the type and the mandatory rule for each output column.
' ImportProcess ties these together: it exports the file, raises RecordProcess per row, tallies
' each verdict in ImportResultInfo and collects messages in MessagesList, raising throttled
' progress events along the way.
Imports System.Windows.Forms
Imports System.IO
Imports OfficeOpenXml

''' <summary>
''' Acts only as a container for the nested import types and the factory below; the private
''' constructor keeps it from being instantiated.
''' </summary>
Public Class Import
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Chooses the reader from the extension alone, ignoring case: for "Data.CSV" the extension
    ''' ".CSV" becomes "csv". The separator and quoting options reach only the CSV reader. A name
    ''' with no extension or any other extension throws ApplicationException quoting the original
    ''' extension. The constructors only store the file name, so the returned reader is not open
    ''' yet; the caller owns it and must dispose it.
    ''' </summary>
    Public Shared Function GetSpreadsheetFile(Filename As String, Optional SeparatorChar As String = ";", Optional StringsBetweenApix As Boolean = True) As SpreadsheetFileBase
        Dim ext As String = Path.GetExtension(Filename).Replace(".", "").ToLower()

        Select Case ext
            Case "csv"
                Return New CSVFile(Filename, SeparatorChar, StringsBetweenApix)
            Case "xlsx"
                Return New ExcelFile(Filename)
            Case Else
                Throw New ApplicationException("Tipo di file non previsto: " & Path.GetExtension(Filename))
        End Select
    End Function

#Region "Definitions"
    ''' <summary>
    ''' Describes one output column: its name and .NET type, where its value comes from (a source
    ''' column or a fixed value) and whether it may be empty. The pipe-separated text read by the
    ''' constructor and SetDefinition is the same text that DefinitionStr produces.
    ''' </summary>
    Public Class FieldDefinition
        Public ReadOnly FieldName As String
        Public ReadOnly FieldType As Type
        Public ReadOnly IsEditable As Boolean = True
        Public ReadOnly IsMandatory As Boolean = False
        ''' <summary>
        ''' Header text, or column letter when no header row is used, looked up in
        ''' SpreadsheetFileBase.ColumnNames; Nothing or empty means the field takes no value from
        ''' the file.
        ''' </summary>
        Public ImportColumnName As String
        Public IsFixed As Boolean = False
        ''' <summary>
        ''' Written into every exported row in place of a file value when IsFixed is set.
        ''' </summary>
        Public FixedValue As Object = Nothing
        ''' <summary>
        ''' A fixed culture makes fixed values parse the same on any machine: "3.5" becomes 3.5 for
        ''' a Double even where the system uses a comma as decimal separator.
        ''' </summary>
        Private Shared enUSCulture As New Globalization.CultureInfo("en-US")

        ''' <summary>
        ''' Quoted parts may contain the pipe because the split honours double quotes. Name and type
        ''' are set before SetDefinition runs, because it compares against FieldName and converts
        ''' the fixed value to FieldType. Type.GetType is told to throw when the type is not found
        ''' and to ignore case, so a bad type name fails here rather than during export.
        ''' </summary>
        Public Sub New(DefinitionStr As String)
            Dim fields As String() = SHA.SplitParametricString(DefinitionStr, "|", """", """")

            If fields.Length < 7 Then Throw New ArgumentException("DefinitionStr must have 7 fields separated by |. Content: " & DefinitionStr)

            FieldName = SHA.StringDeApix(fields(0))
            FieldType = Type.GetType(SHA.StringDeApix(fields(1)), True, True)
            SetDefinition(fields)

            IsEditable = SHA.StringDeApix(CStr(SHA.ConvertToBoolean(fields(5), False)))
            IsMandatory = SHA.StringDeApix(CStr(SHA.ConvertToBoolean(fields(6), False)))
        End Sub

        ''' <summary>
        ''' Reapplies the source column, fixed flag and fixed value to an existing field; name and
        ''' type stay as constructed. The parts are ordered 0 name, 1 type, 2 source column, 3 fixed
        ''' flag, 4 fixed value, 5 editable, 6 mandatory, and this method reads only parts 0 to 4.
        ''' </summary>
        Public Sub SetDefinition(DefinitionFields As String())
            If DefinitionFields.Length < 7 Then Throw New ArgumentException("DefinitionStr must have 7 fields separated by |. Got " & DefinitionFields.Length)

            ' The name check ignores case, so a definition for "Code" may update a field named
            ' "CODE".
            If String.Compare(SHA.StringDeApix(DefinitionFields(0)), FieldName, True) <> 0 Then Throw New ApplicationException("SetDefinition could be used only on the same field. Passed definition for " & DefinitionFields(0) & ", while this field is " & FieldName)

            ' An empty third part clears the source column rather than keeping the previous one.
            If DefinitionFields(2) <> "" Then
                ImportColumnName = SHA.StringDeApix(DefinitionFields(2).Trim())
            Else
                ImportColumnName = Nothing
            End If

            IsFixed = SHA.ConvertToBoolean(DefinitionFields(3), False)

            ' The fixed value has three forms: the bare word NULL gives Nothing, a quoted value is
            ' kept as a string with its quotes removed, and anything else is converted to
            ' FieldType with en-US rules. For example "12.5" for a Decimal field yields 12.5,
            ' while text that cannot be converted throws.
            If DefinitionFields(4) = "NULL" Then
                FixedValue = Nothing
            ElseIf DefinitionFields(4).StartsWith("""") AndAlso DefinitionFields(4).EndsWith("""") Then
                FixedValue = SHA.StringDeApix(DefinitionFields(4))
            Else
                FixedValue = Convert.ChangeType(DefinitionFields(4), FieldType, enUSCulture)
            End If
        End Sub

        ''' <summary>
        ''' Builds the same seven-part text the constructor parses. Name, type, source column and
        ''' fixed value are wrapped in quotes; a missing source column becomes an empty part and a
        ''' missing fixed value becomes NULL. Because a fixed value is always written quoted,
        ''' reloading it takes the string branch of SetDefinition, so it comes back as text whatever
        ''' FieldType is.
        ''' </summary>
        Public ReadOnly Property DefinitionStr As String
            Get
                Return String.Format("""{0}""|""{1}""|{2}|{3}|{4}|{5}|{6}",
                                     FieldName, FieldType.ToString(),
                                     If(ImportColumnName IsNot Nothing, """" & ImportColumnName & """", ""), SHA.BooleanToString(IsFixed),
                                     If(FixedValue Is Nothing, "NULL", """" & CStr(FixedValue) & """"), SHA.BooleanToString(IsEditable),
                                     SHA.BooleanToString(IsMandatory)
                )
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Keeps field definitions in insertion order and also indexes them by FieldName, so both
    ''' Fields(i) and Fields("Name") work. Adding a second field with the same name throws. The key
    ''' lookup uses the default string comparer, which is case-sensitive, unlike the name check in
    ''' SetDefinition.
    ''' </summary>
    Public Class FieldDefinitionsList
        Inherits System.Collections.ObjectModel.KeyedCollection(Of String, FieldDefinition)
        Protected Overrides Function GetKeyForItem(item As FieldDefinition) As String
            Return item.FieldName
        End Function
    End Class

    ''' <summary>
    ''' Holds everything needed to turn one file into a DataTable: the field list, which sheet to
    ''' read, where the header row is and how many leading records to skip. HeaderRowIndex -1 means
    ''' there is no header row, so source columns are addressed by letter. SkipRows counts raw
    ''' records from the top, header included, so a header at record 0 needs SkipRows of at least 1
    ''' to stay out of the data.
    ''' </summary>
    Public Class ImportDefinition
        Public Fields As New FieldDefinitionsList
        Public SheetIndex As Integer
        Public HeaderRowIndex As Integer
        Public SkipRows As Integer
        Public IgnoreRowsWithErrors As Boolean = True
        Public Filename As String

        ''' <summary>
        ''' These defaults suit a file whose first record is a header, with data starting on the
        ''' next record.
        ''' </summary>
        Public Sub New()
            IgnoreRowsWithErrors = True
            HeaderRowIndex = 0
            SkipRows = 1
            IgnoreRowsWithErrors = True
        End Sub

        ''' <summary>
        ''' The field list is replaced, so the result holds exactly the fields stored in the file.
        ''' </summary>
        Public Sub New(Filename As String)
            LoadFile(Filename, True)
        End Sub

        ''' <summary>
        ''' Reads the INI layout that SaveFile writes. With ReplaceFields the field list is rebuilt
        ''' from the file. Without it, only fields already in the list are updated through
        ''' SetDefinition, and file entries with unknown names are skipped, so a caller keeps its
        ''' own field set and takes only the column mapping and fixed values. Any failure, including
        ''' a bad definition string, is rethrown as ApplicationException naming the file.
        ''' </summary>
        Public Sub LoadFile(Filename As String, Optional ReplaceFields As Boolean = False)
            Try
                Dim ini As New INIFile(Filename, False)

                ' A Version of "0", which is also the fallback requested here, rejects the file
                ' before any setting is changed.
                If ini.GetKey("Header", "Version", "0") = "0" Then Throw New ApplicationException("Definition version not specified in definition file")

                SheetIndex = ini.GetKey("General", "SheetIndex", 0)
                HeaderRowIndex = ini.GetKey("General", "HeaderRowIndex", 0)
                SkipRows = ini.GetKey("General", "SkipRows", 0)
                ' Each key falls back to the value passed here, not to the constructor defaults: a
                ' missing SkipRows becomes 0, so a header at record 0 is also read as a data
                ' record.
                IgnoreRowsWithErrors = SHA.ConvertToBoolean(ini.GetKey("General", "IgnoreRowsWithErrors", False), False)
                Me.Filename = ini.GetKey("General", "Filename", "")

                If ReplaceFields Then
                    Fields.Clear()
                End If

                ' Sections are numbered with three digits from Field001 and read until the first
                ' one whose Definition is empty. A gap therefore ends the list early: with
                ' Field001 and Field003, only Field001 is read.
                Dim i As Integer = 1
                Do
                    Dim curDefinitionStr As String = ini.GetKey("Field" & i.ToString("000"), "Definition", "")
                    If curDefinitionStr = "" Then Exit Do

                    If ReplaceFields Then
                        Fields.Add(New FieldDefinition(curDefinitionStr))
                    Else
                        ' The string is split here, not in FieldDefinition, to get the name needed
                        ' for the lookup. The match is exact because Contains uses the
                        ' collection's case-sensitive key comparer.
                        Dim definitionFields As String() = SHA.SplitParametricString(curDefinitionStr, "|", """", """")

                        If definitionFields.Length < 7 Then Throw New ArgumentException("DefinitionStr must have 7 fields separated by |. Got " & definitionFields.Length)

                        Dim fieldName As String = SHA.StringDeApix(definitionFields(0))
                        If Fields.Contains(fieldName) Then
                            Fields(fieldName).SetDefinition(definitionFields)
                        End If
                    End If

                    i += 1
                Loop
            Catch ex As Exception
                Throw New ApplicationException("Error loading definition file: " & Filename, ex)
            End Try
        End Sub

        ''' <summary>
        ''' Writes the layout that LoadFile reads, with version 1 so its version check passes.
        ''' Fields are numbered by list position starting at 1 (index 0 becomes Field001), matching
        ''' the loop in LoadFile. Errors are wrapped in ApplicationException with the file name.
        ''' </summary>
        Public Sub SaveFile(Filename As String)
            Try
                Dim ini As New INIFile(Filename, True)

                ini.SetKey("Header", "Version", "1")

                ini.SetKey("General", "SheetIndex", SheetIndex)
                ini.SetKey("General", "HeaderRowIndex", HeaderRowIndex)
                ini.SetKey("General", "SkipRows", SkipRows)
                ini.SetKey("General", "IgnoreRowsWithErrors", IgnoreRowsWithErrors)
                ini.SetKey("General", "Filename", Me.Filename)

                For i As Integer = 0 To Fields.Count - 1
                    ini.SetKey("Field" & (i + 1).ToString("000"), "Definition", Fields(i).DefinitionStr)
                Next

                ini.Save()
            Catch ex As Exception
                Throw New ApplicationException("Error saving definition file: " & Filename, ex)
            End Try
        End Sub


    End Class
#End Region

#Region "Results class"

    ''' <summary>
    ''' The verdict a RecordProcess handler leaves on each row; NotProcessed is the starting value
    ''' and is counted in no tally.
    ''' </summary>
    Public Enum RecordProcessResultEnum
        NotProcessed
        Imported
        Ignored
        [Error]
    End Enum


    ''' <summary>
    ''' Per-run counters kept by ImportProcess. Each On... method raises RecordProcessed together
    ''' with exactly one category, so through these methods RecordProcessed equals RecordImported +
    ''' RecordIgnored + RecordErrors. It can stay below TotalRecord when handlers leave rows
    ''' NotProcessed.
    ''' </summary>
    Public Class ImportResultInfo
        Public TotalRecord As Integer
        Public RecordProcessed As Integer
        Public RecordImported As Integer
        Public RecordIgnored As Integer
        Public RecordErrors As Integer

        Public Sub New()
        End Sub

        Public Sub New(TotalRecord As Integer)
            Me.TotalRecord = TotalRecord
        End Sub

        Public Sub OnRecordImported()
            RecordProcessed += 1
            RecordImported += 1
        End Sub

        Public Sub OnRecordIgnored()
            RecordProcessed += 1
            RecordIgnored += 1
        End Sub

        Public Sub OnRecordError()
            RecordProcessed += 1
            RecordErrors += 1
        End Sub

        ''' <summary>
        ''' Also zeroes TotalRecord, so DoProcess sets it again once the file is loaded.
        ''' </summary>
        Public Sub Clear()
            TotalRecord = 0
            RecordProcessed = 0
            RecordImported = 0
            RecordIgnored = 0
            RecordErrors = 0
        End Sub
    End Class

#End Region

#Region "Processing classes"
    ''' <summary>
    ''' A progress payload reused across a whole run: DoProcess creates one instance and refreshes
    ''' it with SetData before each raise.
    ''' </summary>
    Public Class ProcessProgressEventArgs
        Inherits EventArgs

        Public TotalRecord As Integer
        Public ProcessedRecords As Integer
        Public Status As String

        Public Sub New(TotalRecord As Integer)
            Me.TotalRecord = TotalRecord
            ProcessedRecords = 0
        End Sub

        ''' <summary>
        ''' Returns the same instance so it can be passed straight to RaiseEvent. ProcessedRecords
        ''' is capped at TotalRecord: 120 against a total of 100 reports 100.
        ''' </summary>
        Public Function SetData(ProcessedRecords As Integer, Status As String) As ProcessProgressEventArgs
            Me.ProcessedRecords = ProcessedRecords
            If Me.ProcessedRecords > TotalRecord Then
                Me.ProcessedRecords = TotalRecord
            End If
            Me.Status = Status
            Return Me
        End Function

        ''' <summary>
        ''' The share of processed records on a 0 to 100 scale: 50 processed out of 200 gives 25.
        ''' </summary>
        ReadOnly Property Percent As Single
            Get
                Return (CSng(ProcessedRecords) / CSng(TotalRecord)) * 100
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A mutable per-row exchange between ImportProcess and its RecordProcess handler: the handler
    ''' reads DR, sets Result and optionally Message, and DoProcess reads both back after the event
    ''' returns. Unlike the other argument classes, it does not derive from EventArgs.
    ''' </summary>
    Public Class RecordProcessEventArgs
        Public ReadOnly DR As DataRow
        Public Result As RecordProcessResultEnum = RecordProcessResultEnum.NotProcessed
        Public Message As String = Nothing

        Public Sub New(DR As DataRow)
            Me.DR = DR
        End Sub

    End Class

    Public Class MessageAddedEventArgs
        Inherits EventArgs
        Public ReadOnly Message As MessageInfo
        Public Sub New(Message As MessageInfo)
            Me.Message = Message
        End Sub
    End Class

    ''' <summary>
    ''' Runs an import and lets the caller's handlers decide what happens to each row.
    ''' </summary>
    Public Class ImportProcess
        Public Event ProcessProgress(sender As Object, e As ProcessProgressEventArgs)
        Public Event RecordProcess(sender As Object, e As RecordProcessEventArgs)
        Public Event MessageAdded(sender As Object, e As MessageAddedEventArgs)

        Public Definition As ImportDefinition
        ''' <summary>
        ''' The source file read by DoProcess; Definition.Filename is not consulted.
        ''' </summary>
        Public Filename As String
        Public ImportedDataTable As DataTable
        Public Result As New ImportResultInfo
        ''' <summary>
        ''' DoProcess does not clear this list, so messages from earlier runs stay in it while
        ''' Result restarts from zero.
        ''' </summary>
        Public Messages As New MessagesList
        Public Tag As Object

        Public Sub New()
        End Sub

        Public Sub New(Definition As ImportDefinition)
            Me.Definition = Definition
        End Sub

        ''' <summary>
        ''' Opens the file through GetSpreadsheetFile with its default CSV separator and quoting,
        ''' exports it through Definition, then raises RecordProcess once per row in table order and
        ''' tallies each verdict. Progress is raised once before loading, then at most every
        ''' ProgressEverymSec milliseconds, or for every row when it is 0. Returns True on success;
        ''' any failure, including one thrown by a handler, is wrapped in ApplicationException, and
        ''' the reader is disposed in every case.
        ''' </summary>
        Public Function DoProcess(DetailedHandling As Boolean, Optional ProgressEverymSec As Integer = 500) As Boolean
            Dim CSVF As SpreadsheetFileBase = Nothing
            Dim sw As New Stopwatch()
            Dim ea As New ProcessProgressEventArgs(0)
            Try
                Result.Clear()
                ImportedDataTable = Nothing

                RaiseEvent ProcessProgress(Me, ea.SetData(0, "Caricamento dati da file in corso..."))
                CSVF = Import.GetSpreadsheetFile(Filename)
                ' Records already filtered by ExportToDataTable (skipped, failed conversion, or
                ' missing mandatory values) never reach the handlers or the totals.
                ImportedDataTable = CSVF.ExportToDataTable(Definition)
                ea.TotalRecord = ImportedDataTable.Rows.Count
                Result.TotalRecord = ImportedDataTable.Rows.Count

                sw.Start()
                Dim i As Integer
                For Each DR As DataRow In ImportedDataTable.Rows
                    Dim RPEA As New RecordProcessEventArgs(DR)

                    ' The stopwatch starts just before the loop, so with the default of 500 ms the
                    ' first row raises no progress, and a row is reported only once 500 ms have
                    ' passed since the previous report. The report passes i rows done while the
                    ' status names row i + 1: i = 9 gives 9 processed and record 10.
                    If ProgressEverymSec = 0 OrElse sw.ElapsedMilliseconds >= ProgressEverymSec Then
                        RaiseEvent ProcessProgress(Me, ea.SetData(i, String.Format("Importazione record {0:N0} di {1:N0}", i + 1, ImportedDataTable.Rows.Count)))
                        sw.Restart()
                    End If
                    RaiseEvent RecordProcess(Me, RPEA)
                    ' Each verdict picks both the tally and the icon for the handler's message:
                    ' Error, Warning or Information. NotProcessed adds nothing, and its message is
                    ' dropped.
                    Select Case RPEA.Result
                        Case RecordProcessResultEnum.Error
                            Result.OnRecordError()
                            If RPEA.Message IsNot Nothing Then Messages.Add(RPEA.Message, MessageBoxIcon.Error)
                        Case RecordProcessResultEnum.Ignored
                            Result.OnRecordIgnored()
                            If RPEA.Message IsNot Nothing Then Messages.Add(RPEA.Message, MessageBoxIcon.Warning)
                        Case RecordProcessResultEnum.Imported
                            Result.OnRecordImported()
                            If RPEA.Message IsNot Nothing Then Messages.Add(RPEA.Message, MessageBoxIcon.Information)
                        Case Else
                    End Select

                    i += 1
                Next

                Return True

            Catch ex As Exception
                Throw New ApplicationException("Errore processo importazione da file", ex)
            Finally
                ' ExportToDataTable has already called OnEndRead; Dispose calls it again and finds
                ' the streams already cleared.
                If CSVF IsNot Nothing Then CSVF.Dispose()
            End Try
        End Function
    End Class
#End Region

#Region "Messages"
    ''' <summary>
    ''' A timestamped message; DateTime holds local time at creation.
    ''' </summary>
    Public Class MessageInfo
        Public DateTime As Date
        Public Message As String
        Public Type As MessageBoxIcon

        Public Sub New(Message As String, Type As MessageBoxIcon)
            DateTime = Now
            Me.Message = Message
            Me.Type = Type
        End Sub
    End Class

    Public Class MessagesList
        Inherits Collections.ObjectModel.Collection(Of MessageInfo)
        ''' <summary>
        ''' Builds and stamps the MessageInfo, then returns it so the caller can keep a reference.
        ''' </summary>
        Public Function Add(Message As String, Type As MessageBoxIcon) As MessageInfo
            Dim MI As New MessageInfo(Message, Type)
            MyBase.Add(MI)
            Return MI
        End Function
    End Class
#End Region

#Region "Frontend modules"
#Region "CSV"
    ''' <summary>
    ''' Reads a delimited text file, one physical line per record. With StringsBetweenApix each line
    ''' is split honouring double quotes, and each field is trimmed and unquoted; otherwise the line
    ''' is split on the first character of SeparatorChar and each field is only trimmed. Sheets are
    ''' not supported, so the sheet index is ignored.
    ''' </summary>
    Public Class CSVFile
        Inherits SpreadsheetFileBase

        Private SeparatorChar As String
        Private StringsBetweenApix As Boolean
        Private File As System.IO.FileStream
        Private Stream As System.IO.StreamReader
        Private CurrentRow As String
        Private CurrentFields As String()

        Public Sub New(Filename As String, Optional SeparatorChar As String = ";", Optional StringsBetweenApix As Boolean = True)
            MyBase.New(Filename)
            Me.SeparatorChar = SeparatorChar
            Me.StringsBetweenApix = StringsBetweenApix
        End Sub

        ''' <summary>
        ''' Opens the file read-only while letting others read it too; opening fails while another
        ''' process holds the file open for writing.
        ''' </summary>
        Protected Overrides Sub OnStartRead(SheetIndex As Integer)
            File = New System.IO.FileStream(Filename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
            Stream = New IO.StreamReader(File)
            CurrentRow = Nothing
            CurrentFields = Nothing
        End Sub

        ''' <summary>
        ''' Closes the reader before the underlying stream and clears the current record. Every step
        ''' checks for null first, so a second call only clears fields that are already empty.
        ''' </summary>
        Protected Overrides Sub OnEndRead()
            If Stream IsNot Nothing Then
                Stream.Close()
                Stream.Dispose()
                Stream = Nothing
            End If

            If File IsNot Nothing Then
                File.Close()
                File.Dispose()
                File = Nothing
            End If

            CurrentRow = Nothing
            CurrentFields = Nothing
        End Sub

        ''' <summary>
        ''' Each call consumes one line. With quoting off, an empty line still counts as a record
        ''' and splits into a single empty field.
        ''' </summary>
        Protected Overrides Function OnReadNextRecord() As Boolean
            If Stream.EndOfStream Then
                Return False
            Else
                CurrentRow = Stream.ReadLine()
                If StringsBetweenApix Then
                    CurrentFields = SHA.SplitParametricString(CurrentRow, SeparatorChar, """", """")
                Else
                    ' CChar keeps only the first character, so a separator of ";;" splits on ";".
                    CurrentFields = CurrentRow.Split(CChar(SeparatorChar))
                End If

                For i As Integer = 0 To CurrentFields.Length - 1
                    If StringsBetweenApix Then
                        CurrentFields(i) = SHA.StringDeApix(CurrentFields(i).Trim())
                    Else
                        CurrentFields(i) = CurrentFields(i).Trim()
                    End If
                Next
                Return True
            End If
        End Function

        ''' <summary>
        ''' The count comes from the current line, so lines may differ: "a;b" after "x;y;z" reports
        ''' 2 columns.
        ''' </summary>
        Protected Overrides Function OnGetColumnsCount() As Integer
            If CurrentFields IsNot Nothing Then
                Return CurrentFields.Length
            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Columns past the end of a short line read as Nothing instead of throwing.
        ''' </summary>
        Protected Overrides Function OnGetFieldValue(ColumnIndex As Integer) As Object
            If CurrentFields IsNot Nothing AndAlso ColumnIndex < CurrentFields.Length Then
                Return CurrentFields(ColumnIndex)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' A single placeholder name, so callers that list sheets see one entry.
        ''' </summary>
        Protected Overrides Function OnGetSheets() As String()
            Return {"1"}
        End Function

        Protected Overrides Function OnSupportSheets() As Boolean
            Return False
        End Function

        Protected Overrides Function IsOpen() As Boolean
            Return (File IsNot Nothing AndAlso Stream IsNot Nothing)
        End Function
    End Class
#End Region

#Region "EXCEL"
    ''' <summary>
    ''' Reads a .xlsx workbook through EPPlus, treating each worksheet row up to the count reported
    ''' by the sheet's Dimension as a record.
    ''' </summary>
    Public Class ExcelFile
        Inherits SpreadsheetFileBase

        Private File As System.IO.FileStream
        Private Xls As ExcelPackage
        Private Sheet As ExcelWorksheet
        Private CurrentRowIndex As Integer

        Sub New(Filename As String)
            MyBase.New(Filename)
        End Sub

        ''' <summary>
        ''' SheetIndex is 0-based while the code addresses worksheets from 1, so index 0 opens the
        ''' first sheet. An index below 0 opens the workbook without choosing a sheet, which
        ''' OnGetSheets uses to list names only. CurrentRowIndex 0 means no row has been read yet.
        ''' </summary>
        Protected Overrides Sub OnStartRead(SheetIndex As Integer)
            File = New IO.FileStream(Filename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
            Xls = New ExcelPackage(File)
            If SheetIndex >= 0 Then
                Sheet = Xls.Workbook.Worksheets(SheetIndex + 1)
            End If
            CurrentRowIndex = 0
        End Sub

        Protected Overrides Sub OnEndRead()
            If Sheet IsNot Nothing Then
                Sheet.Dispose()
                Sheet = Nothing
            End If

            If Xls IsNot Nothing Then
                Xls.Dispose()
                Xls = Nothing
            End If

            If File IsNot Nothing Then
                File.Dispose()
                File = Nothing
            End If

            CurrentRowIndex = 0
        End Sub

        ''' <summary>
        ''' Advances to the next 1-based row until Dimension.Rows is reached; an empty sheet has no
        ''' Dimension and yields no records. With Rows = 3 the calls return rows 1, 2 and 3, then
        ''' False.
        ''' </summary>
        Protected Overrides Function OnReadNextRecord() As Boolean
            If Sheet.Dimension IsNot Nothing AndAlso CurrentRowIndex < Sheet.Dimension.Rows Then
                CurrentRowIndex += 1
                Return True
            Else
                Return False
            End If
        End Function

        Protected Overrides Function OnGetColumnsCount() As Integer
            If Sheet IsNot Nothing AndAlso Sheet.Dimension IsNot Nothing Then
                Return Sheet.Dimension.Columns
            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Converts the 0-based column index to the 1-based one EPPlus uses and returns the cell's
        ''' raw value, which is Nothing for an empty cell.
        ''' </summary>
        Protected Overrides Function OnGetFieldValue(ColumnIndex As Integer) As Object
            Return Sheet.GetValue(CurrentRowIndex, ColumnIndex + 1)
        End Function


        ''' <summary>
        ''' Works whether or not a read is in progress. It opens the workbook only if it is closed,
        ''' and in the Finally it closes the workbook only if it opened it, so an ongoing read keeps
        ''' its sheet and current row.
        ''' </summary>
        Protected Overrides Function OnGetSheets() As String()
            Dim Sheets As New List(Of String)
            Dim ow As Boolean = IsOpen()
            Try
                If Not ow Then
                    OnStartRead(-1)
                End If

                For i As Integer = 1 To Xls.Workbook.Worksheets.Count
                    Sheets.Add(Xls.Workbook.Worksheets(i).Name)
                Next
                Return Sheets.ToArray
            Finally
                If Not ow Then
                    OnEndRead()
                End If
            End Try
        End Function

        Protected Overrides Function OnSupportSheets() As Boolean
            Return True
        End Function

        Protected Overrides Function IsOpen() As Boolean
            Return (File IsNot Nothing AndAlso Xls IsNot Nothing)
        End Function
    End Class
#End Region
#End Region

#Region "Base class for open any type of document"
    ''' <summary>
    ''' The template for every reader. Callers drive it in a fixed order: OnStartRead, then
    ''' OnReadNextRecord until it returns False, reading OnGetColumnsCount and OnGetFieldValue for
    ''' the current record, and finally OnEndRead. Both public read methods call OnEndRead in a
    ''' Finally, so each read leaves the file closed.
    ''' </summary>
    Public MustInherit Class SpreadsheetFileBase
        Implements IDisposable

        Public Filename As String
        ''' <summary>
        ''' Maps a header text or column letter to its 0-based column index; each ExportToDataTable
        ''' call rebuilds it.
        ''' </summary>
        Public ColumnNames As New Dictionary(Of String, Integer)
        Private SheetNamesCache As String() = Nothing

        Protected MustOverride Sub OnStartRead(SheetIndex As Integer)
        Protected MustOverride Function OnReadNextRecord() As Boolean
        Protected MustOverride Function OnGetColumnsCount() As Integer
        Protected MustOverride Sub OnEndRead()
        Protected MustOverride Function IsOpen() As Boolean
        Protected MustOverride Function OnGetFieldValue(ColumnIndex As Integer) As Object
        Protected MustOverride Function OnGetSheets() As String()
        Protected MustOverride Function OnSupportSheets() As Boolean


        Protected Sub New()
        End Sub

        Protected Sub New(Filename As String)
            Me.Filename = Filename
        End Sub

        Protected Overridable Function GetFieldValue(SourceValue As Object, DestType As Type) As Object
            Return Convert.ChangeType(SourceValue, DestType)
        End Function

        ''' <summary>
        ''' Sheet names are fetched once per instance and then reused, even if the file changes
        ''' afterwards.
        ''' </summary>
        Public ReadOnly Property SheetNames As String()
            Get
                If SheetNamesCache Is Nothing Then
                    SheetNamesCache = OnGetSheets()
                End If
                Return SheetNamesCache
            End Get
        End Property

        Public ReadOnly Property SupportsSheets As Boolean
            Get
                Return OnSupportSheets()
            End Get
        End Property

        ''' <summary>
        ''' Turns a 0-based index into letters by repeated division by 26, appending the least
        ''' significant letter first. So 0 gives "A", 25 gives "Z", and 26 gives "A" then "B",
        ''' making "AB".
        ''' </summary>
        Private Function GetColumnName(Index As Integer) As String
            Dim Labels As String() = {"A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z"}
            Dim res As String = ""

            Do
                Dim lettera As Integer = Index Mod Labels.Length
                Index = Index \ Labels.Length

                res &= Labels(lettera)
            Loop While (Index <> 0)

            Return res
        End Function

        ''' <summary>
        ''' Loads up to RowsCount raw records, header records included, into columns named A, B, C
        ''' and so on. The column count is fixed by the first record: later records with more fields
        ''' are cut to it, and shorter CSV lines fill with Nothing. FieldsCount and curRow are
        ''' declared inside the loop without initializers, so in Visual Basic they keep their
        ''' first-iteration values; curRow can be reused because Rows.Add copies the values into a
        ''' new row.
        ''' </summary>
        Public Function GetPreviewDataTable(SheetIndex As Integer, RowsCount As Integer) As DataTable
            Dim i As Integer = 0
            Dim DT As New DataTable

            Try
                OnStartRead(SheetIndex)

                Do While i < RowsCount AndAlso OnReadNextRecord()
                    Dim FieldsCount As Integer
                    Dim curRow As Object()
                    Dim x As Integer

                    If i = 0 Then
                        FieldsCount = OnGetColumnsCount()

                        For x = 0 To FieldsCount - 1
                            DT.Columns.Add(GetColumnName(x))
                        Next
                        ReDim curRow(FieldsCount - 1)
                    End If

                    For x = 0 To FieldsCount - 1
                        curRow(x) = OnGetFieldValue(x)
                    Next
                    DT.Rows.Add(curRow)

                    i += 1
                Loop

                Return DT
            Catch ex As Exception
                Throw New ApplicationException("Error getting a preview from file " & Filename, ex)
            Finally
                OnEndRead()
            End Try
        End Function

        ''' <summary>
        ''' Builds a typed DataTable with one column per field, then reads records. It indexes the
        ''' source columns from the header record and turns every record at or after SkipRows into a
        ''' row. RowsCount limits the raw records read (0 means all), so header and skipped records
        ''' use up part of it. A row is dropped when a mandatory field ends up null, or when a value
        ''' fails conversion and IgnoreRowsWithErrors is set; any other failure aborts with an
        ''' ApplicationException naming the file.
        ''' </summary>
        Public Function ExportToDataTable(Definition As ImportDefinition, Optional RowsCount As Integer = 0) As DataTable
            Dim i As Integer
            Dim DT As New DataTable
            Dim DR As DataRow
            Dim x As Integer
            Dim ColumnHeaderFound As Boolean = False
            Dim FieldImportIndex As Integer
            Dim Escluso As Boolean

            ColumnNames.Clear()

            Try

                'Aggiungo le colonne al DT
                For fieldIndex As Integer = 0 To Definition.Fields.Count - 1
                    With Definition.Fields(fieldIndex)
                        ' Mandatory fields disallow DBNull; the check below drops rows with such
                        ' nulls before Rows.Add could reject them.
                        DT.Columns.Add(.FieldName, .FieldType).AllowDBNull = Not .IsMandatory
                    End With
                Next

                OnStartRead(Definition.SheetIndex)

                Do While OnReadNextRecord() AndAlso (RowsCount = 0 OrElse i < RowsCount)
                    ' The header is handled once: at record 0 when HeaderRowIndex is -1, or at the
                    ' record equal to HeaderRowIndex. An index below -1 matches neither test, so
                    ' no column names are registered.
                    If Not ColumnHeaderFound AndAlso ((i = 0 AndAlso Definition.HeaderRowIndex = -1) OrElse (Definition.HeaderRowIndex >= 0 AndAlso i = Definition.HeaderRowIndex)) Then
                        'Cerco le colonne importate
                        For x = 0 To OnGetColumnsCount() - 1
                            ' Without a header row the column letters become the names, so a field
                            ' reads column C by setting ImportColumnName to "C".
                            If Definition.HeaderRowIndex < 0 Then
                                ColumnNames.Add(GetColumnName(x), x)
                            Else
                                Dim Value As String = OnGetFieldValue(x)
                                Dim xx As Integer = 0
                                Dim ColName As String
                                ' Repeated header texts get a numeric suffix so each column stays
                                ' addressable: headers Name, Name, Name register as "Name",
                                ' "Name1" and "Name2". The dictionary lookup is case-sensitive.
                                Do
                                    ColName = Value & If(xx = 0, "", xx)
                                    If Not ColumnNames.ContainsKey(ColName) Then Exit Do
                                    xx += 1
                                Loop
                                ColumnNames.Add(ColName, x)
                            End If
                        Next

                        ColumnHeaderFound = True
                    End If

                    ' Records before SkipRows are read only for the header: with HeaderRowIndex 2
                    ' and SkipRows 3, records 0 to 2 produce no rows.
                    If i >= Definition.SkipRows Then
                        Escluso = False
                        DR = DT.NewRow()
                        For Each FieldDef As FieldDefinition In Definition.Fields
                            If FieldDef.IsFixed Then
                                DR(FieldDef.FieldName) = FieldDef.FixedValue
                            ElseIf FieldDef.ImportColumnName IsNot Nothing AndAlso FieldDef.ImportColumnName <> "" Then
                                ' A mapped column missing from the header aborts the export even
                                ' when IgnoreRowsWithErrors is set, because it is thrown outside
                                ' the Try below.
                                If Not ColumnNames.ContainsKey(FieldDef.ImportColumnName) Then Throw New ApplicationException("Colonna configurata per il campo " & FieldDef.FieldName & " """ & FieldDef.ImportColumnName & """ non presente")
                                FieldImportIndex = ColumnNames(FieldDef.ImportColumnName)
                                ' A value that does not convert to the column type drops the row
                                ' when IgnoreRowsWithErrors is set, otherwise aborts the export.
                                Try
                                    DR(FieldDef.FieldName) = OnGetFieldValue(FieldImportIndex)
                                Catch ex As ArgumentException When Definition.IgnoreRowsWithErrors
                                    Escluso = True
                                    Exit For
                                End Try
                            End If
                            ' This check also runs for fixed and unmapped fields, so a mandatory
                            ' field with neither a source column nor a fixed value drops every
                            ' row.
                            If FieldDef.IsMandatory AndAlso DR.IsNull(FieldDef.FieldName) Then
                                Escluso = True
                                Exit For
                            End If
                        Next
                        If Not Escluso Then
                            DT.Rows.Add(DR)
                        End If
                    End If
                    i += 1
                Loop

                Return DT
            Catch ex As Exception
                Throw New ApplicationException("Error reading from file " & Filename, ex)
            Finally
                OnEndRead()
            End Try
        End Function

#Region "IDisposable Support"
        Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' OnEndRead runs only on the first Dispose(True); later calls just set the flag again.
            If Not Me.disposedValue Then
                If disposing Then
                    OnEndRead()
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(disposing As Boolean).
            Dispose(True)

        End Sub
#End Region

    End Class

#End Region
End Class
