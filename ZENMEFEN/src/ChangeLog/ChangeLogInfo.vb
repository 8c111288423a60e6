' Reads, filters, merges and writes a plain-text changelog. The text starts with a "CHANGELOG"
' line, followed by unindented header lines (version, date, optional module) and indented child
' lines. ChangeLogInfo.LoadStream turns each header into a ChangeLogItem and each typed, dashed,
' comment or continuation line into ChangeLogItemLine data under the current item. The items sit
' in a SortedSet, so enumeration, filtering, formatting and Save all follow
' ChangeLogItem.CompareTo: date, then module, then version, then read order. SerializedText writes
' the same layout that the header constructor and LoadStream read back.
Option Explicit On
Option Strict On

Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Text

Namespace ChangeLog

    ''' <summary>
    ''' Descrive un changelog unitario, quello che analizzeremo per estrarre le informazioni
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ChangeLogItem
        Inherits Collection(Of ZENMEFEN.ChangeLog.ChangeLogItemLine)
        Implements IComparable

        ''' <summary>
        ''' Versione dell'elemento di ChangeLog
        ''' </summary>
        ''' <remarks></remarks>
        Public Version As Version

        ''' <summary>
        ''' Nome del modulo relativo al cambiamento, opzionale. Se non specificato
        ''' sono globali
        ''' </summary>
        ''' <remarks></remarks>
        Public ModuleName As String

        ''' <summary>
        ''' Data del changelog
        ''' </summary>
        ''' <remarks></remarks>
        Public [Date] As DateTime

        ''' <summary>
        ''' Indica l'indice (numero di linea nel file)
        ''' preso durante la lettura
        ''' </summary>
        ''' <remarks></remarks>
        Public Index As Integer

        ''' <summary>
        ''' Indica se il changelog andrà stampato o se non stampabile (timestamp di lavorazione)
        ''' </summary>
        ''' <remarks></remarks>
        Public Visible As Boolean = True

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Costruttore di testo deserializzato
        ''' </summary>
        ''' <param name="VersionDateModuleNameHeader"></param>
        ''' <remarks>Il metodo SerializedText e quello costrutttore di testo deserializzato sono in mutua corrispondeza</remarks>
        Public Sub New(ByVal VersionDateModuleNameHeader As String, ByVal Index As Integer, Optional ByVal DefaultModuleName As String = Nothing)
            ' Fixed Italian culture for the date, matching SerializedText, so a file parses the
            ' same whatever the current thread culture is.
            Static SameVersionFormat As New System.Globalization.CultureInfo("it-IT")

            VersionDateModuleNameHeader = VersionDateModuleNameHeader.TrimEnd()
            ' A header starting with "XXX" (any case) marks the item as not visible; the marker
            ' and the spaces after it are removed before parsing.
            Me.Visible = Not VersionDateModuleNameHeader.StartsWith("XXX", StringComparison.CurrentCultureIgnoreCase)
            If Not Me.Visible Then VersionDateModuleNameHeader = VersionDateModuleNameHeader.Substring(3).TrimStart
            ' Only the first dash splits version from date. A dash at position 0 is treated as no
            ' dash, so the whole text goes to the version.
            Dim DashIndex As Integer = VersionDateModuleNameHeader.IndexOf("-")
            Dim VersionStr As String
            Dim DateStr As String
            Dim ModuleNameStr As String
            ' Example: "1.2.3 - <date> [Core]" gives VersionStr "1.2.3" and DateStr "<date>
            ' [Core]". The bracket search then gives ModuleName "Core" and DateStr "<date>".
            If DashIndex > 0 Then
                VersionStr = VersionDateModuleNameHeader.Substring(0, DashIndex).TrimEnd
                DateStr = VersionDateModuleNameHeader.Substring(DashIndex + 1).TrimStart
                DashIndex = DateStr.IndexOf("[")
                ' A "[" at position 0 (no date before it) is not taken as a module, so the
                ' brackets stay in DateStr.
                If DashIndex > 0 Then
                    If Not DateStr.EndsWith("]") Then Throw New FormatException("Version - Date [Modulename] line is malformed: """ + VersionDateModuleNameHeader + """")
                    ' The length is Length - DashIndex - 2, which drops both the opening "[" and
                    ' the closing "]" already checked above.
                    ModuleNameStr = DateStr.Substring(DashIndex + 1, DateStr.Length - DashIndex - 2)
                    DateStr = DateStr.Substring(0, DashIndex).TrimEnd()
                Else
                    ' Without a bracketed module, the caller's DefaultModuleName is used, which
                    ' may be Nothing.
                    ModuleNameStr = DefaultModuleName
                End If
            Else
                VersionStr = VersionDateModuleNameHeader
                DateStr = Nothing
                ModuleNameStr = DefaultModuleName
            End If
            ' System.Version parsing needs two to four numeric parts, so "1.2" parses but "1" or
            ' "v1.2" throws.
            Me.Version = New Version(VersionStr)
            Me.Date = Date.Parse(DateStr, SameVersionFormat)
            Me.ModuleName = ModuleNameStr
            Me.Index = Index
        End Sub

        ''' <summary>
        ''' Builds an item directly from parsed values, without any text parsing. Lines are added
        ''' afterwards through the inherited collection methods.
        ''' </summary>
        Public Sub New(ByVal Version As Version, ByVal ModuleName As String, ByVal [Date] As DateTime, ByVal Index As Integer, Optional Visible As Boolean = True)
            Me.Version = Version
            Me.ModuleName = ModuleName
            Me.Date = [Date]
            Me.Index = Index
            Me.Visible = Visible
        End Sub

        ''' <summary>
        ''' Serilizza nel modo "testuale" la riga di changelog, come verrà stampata nel Changelog.txt
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function FormattedText(Optional ByVal IncludeVersion As Boolean = True, Optional ByVal IncludeModuleName As Boolean = True, _
                                 Optional ByVal IncludeDate As Boolean = True, Optional ByVal IncludeLines As Boolean = True, Optional ByVal IncludeChangeTypePrefix As Boolean = True) As String
            ' Produces the display form: "[Module] Ver. x.y <short date>" on one line, then one
            ' line per child line formatted with a "*" marker. A missing module shows as "NO
            ' MODULE NAME". The header line is ended with a newline even when every header part is
            ' excluded.
            Dim b As New StringBuilder
            If IncludeModuleName Then
                If b.Length > 0 Then b.Append(" ")
                b.Append("[" + (If(ModuleName Is Nothing, "NO MODULE NAME", ModuleName)) & "]")
            End If
            If IncludeVersion Then
                If b.Length > 0 Then b.Append(" ")
                b.Append("Ver. " & Version.ToString)
            End If
            If IncludeDate Then
                If b.Length > 0 Then b.Append(" ")
                ' "d" uses the current thread culture, so the shown date format follows the user's
                ' locale, unlike SerializedText.
                b.Append([Date].ToString("d")) 'Forzo al modo corto
            End If
            b.AppendLine()
            If IncludeLines Then
                For Each Line In CType(Me, Collection(Of ChangeLogItemLine))
                    b.AppendLine(Line.FormattedText(True, "*"))
                Next
            End If
            Return b.ToString
        End Function

        ''' <summary>
        ''' Restituisce la prima linea con le informazioni sull'header
        ''' </summary>
        Public ReadOnly Property HeaderText(Optional ByVal IncludeVersion As Boolean = True, Optional ByVal IncludeDate As Boolean = True, Optional ByVal IncludeModuleName As Boolean = True) As String
            Get
                ' Example: version 1.2 with module "Core" gives "1.2 - <short date> [Core]". A
                ' module that is Nothing or empty is left out. With every part excluded, the text
                ' falls back to "NUOVA VERSIONE".
                Dim b As New System.Text.StringBuilder
                If IncludeVersion Then b.Append(Version.ToString)
                If IncludeDate Then
                    If b.Length > 0 Then b.Append(" - ")
                    b.Append([Date].ToString("d"))
                End If
                If IncludeModuleName AndAlso (If(ModuleName, "") <> "") Then
                    If b.Length > 0 Then b.Append(" ")
                    b.Append("[")
                    b.Append(ModuleName)
                    b.Append("]")
                End If
                If b.Length = 0 Then b.Append("NUOVA VERSIONE")
                Return b.ToString
            End Get
        End Property

        ''' <summary>
        ''' Serializza nel modo "testuale" la riga di changelog, come verrà stampata nel Changelog.txt
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>Il metodo SerializedText e quello costrutttore di testo deserializzato sono in mutua corrispondeza</remarks>
        Public Function SerializedText() As String
            ' Writes the header in exactly the form the text constructor parses: an optional "XXX
            ' " marker, then version, " - ", the it-IT short date and " [Module]" when ModuleName
            ' is not Nothing. Each child line's own SerializedText follows on its own line.
            Static SameVersionFormat As New System.Globalization.CultureInfo("it-IT")
            Dim b As New System.Text.StringBuilder
            b.AppendLine((If(Visible, "", "XXX ")) + Version.ToString() + " - " + [Date].ToString("d", SameVersionFormat) + If(ModuleName IsNot Nothing, " [" + ModuleName + "]", ""))
            For Each Line In CType(Me, Collection(Of ChangeLogItemLine))
                b.AppendLine(Line.SerializedText)
            Next
            Return b.ToString
        End Function

        ''' <summary>
        ''' Counts child lines flagged visible. Together with InvisibleLines it always adds up to
        ''' Count.
        ''' </summary>
        Public ReadOnly Property VisibleLines As Integer
            Get
                Dim i As Integer = 0
                For Each Line In CType(Me, Collection(Of ChangeLogItemLine))
                    If Line.Visible Then i += 1
                Next
                Return i
            End Get
        End Property

        Public ReadOnly Property InvisibleLines As Integer
            Get
                Dim i As Integer = 0
                For Each Line In CType(Me, Collection(Of ChangeLogItemLine))
                    If Not Line.Visible Then i += 1
                Next
                Return i
            End Get
        End Property

        ''' <summary>
        ''' Riceve un ChangeLogItemType e restituisce un prefisso stringa mnemonico adeguato per il tipo linea
        ''' </summary>
        ''' <param name="ItemType">Tipo elemento</param>
        ''' <param name="NotSpecifiedPrefix">Prefisso predeterminato della riga non specificata</param>
        ''' <returns></returns>
        ''' <remarks>Ogni singola lingua gestita deve mantenere una tipizzazione delle linee coerente</remarks>
        Public Shared Function GetChangeLogItemTypePrefix(ByVal ItemType As ChangeLogItemType, Optional ByVal NotSpecifiedPrefix As String = "*") As String
            ' SELEZIONARE SEMPRE LA LINGUA PRIMARIA
            Select Case System.Threading.Thread.CurrentThread.CurrentCulture.TwoLetterISOLanguageName.ToUpper
                ' The language of the current culture chooses the labels. Every culture other
                ' than Italian and Spanish (the invariant one included) gets English labels.
                Case "IT"
                    ' NotSpecified returns the caller's prefix ("*" by default), so untyped lines
                    ' keep a bullet rather than a label. An enum value outside the listed cases is
                    ' shown with its ToString text inside the localized "unknown" label.
                    Select Case ItemType
                        Case ChangeLogItemType.Info
                            Return "[INFO]"
                        Case ChangeLogItemType.NewFeature
                            Return "[NOVITA']"
                        Case ChangeLogItemType.Improvement
                            Return "[MIGLIORIA]"
                        Case ChangeLogItemType.BugFix
                            Return "[CORREZIONE]"
                        Case ChangeLogItemType.Activity
                            Return "[ATTIVITA']"
                        Case ChangeLogItemType.Other
                            Return "[ALTRO]"
                        Case ChangeLogItemType.NotSpecified
                            Return NotSpecifiedPrefix
                        Case Else
                            Return "[SCONOSCIUTO: " + ItemType.ToString + "]"
                    End Select
                Case "ES"
                    Select Case ItemType
                        Case ChangeLogItemType.Info
                            Return "[INFO]"
                        Case ChangeLogItemType.NewFeature
                            Return "[NOVEDAD]"
                        Case ChangeLogItemType.Improvement
                            Return "[MEJORIA]"
                        Case ChangeLogItemType.BugFix
                            Return "[SOLUCION]"
                        Case ChangeLogItemType.Activity
                            Return "[ACTIVIDAD]"
                        Case ChangeLogItemType.Other
                            Return "[OTROS]"
                        Case ChangeLogItemType.NotSpecified
                            Return NotSpecifiedPrefix
                        Case Else
                            Return "[DESCONOCIDO: " + ItemType.ToString + "]"
                    End Select
                Case Else
                    Select Case ItemType
                        Case ChangeLogItemType.Info
                            Return "[INFO]"
                        Case ChangeLogItemType.NewFeature
                            Return "[NEW FEATURE]"
                        Case ChangeLogItemType.Improvement
                            Return "[IMPROVEMENT]"
                        Case ChangeLogItemType.BugFix
                            Return "[BUGFIX]"
                        Case ChangeLogItemType.Activity
                            Return "[ACTIVITY]"
                        Case ChangeLogItemType.Other
                            Return "[OTHER]"
                        Case ChangeLogItemType.NotSpecified
                            Return NotSpecifiedPrefix
                        Case Else
                            Return "[UNKNOWN: " + ItemType.ToString + "]"
                    End Select
            End Select
        End Function

        ''' <summary>
        ''' Riceve uno StdText (da ChangeLogItemLine.LineText) e restituisce un ChangeLogItemType
        ''' </summary>
        ''' <param name="StdText">Prefisso tipo di riga da controllare</param>
        ''' <returns></returns>
        ''' <remarks>Ogni singola lingua gestita deve mantenere una tipizzazione delle linee coerente</remarks>
        Friend Shared Function GetChangeLogItemTypeFromStdText(ByVal StdText As String) As ChangeLogItemType
            ' Surrounding square brackets or double quotes are removed first, so "[BugFix]",
            ' "\"bugfix\"" and "BugFix" all give the same type. Enum.TryParse ignores case and
            ' also accepts numeric text. Anything it rejects maps to Other rather than throwing.
            StdText = StdText.Trim
            If (StdText.StartsWith("[") AndAlso StdText.EndsWith("]")) OrElse (StdText.StartsWith("""") AndAlso StdText.EndsWith("""")) Then
                StdText = StdText.Substring(1, StdText.Length - 2)
            End If
            Dim e As ChangeLogItemType
            If Not [Enum].TryParse(StdText, True, e) Then e = ChangeLogItemType.Other
            Return e
        End Function

        ''' <summary>
        ''' Uses FormattedText with every part included.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return FormattedText()
        End Function

        ''' <summary>
        ''' Sets the order of ChangeLogInfo, which is a SortedSet, and also what counts as a
        ''' duplicate there. Two items that compare 0 on all four keys count as the same entry.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            If obj.GetType IsNot GetType(ZENMEFEN.ChangeLog.ChangeLogItem) Then Throw New ApplicationException("ChangeItem object not comparable with " & obj.GetType.Name)
            Dim cList As ZENMEFEN.ChangeLog.ChangeLogItem = CType(obj, ZENMEFEN.ChangeLog.ChangeLogItem)
            Dim tr As Integer, txtSelf, txtObj As String

            ' Prima occorre comparare la data
            tr = Me.Date.CompareTo(cList.Date)
            ' The date is compared first, so items are ordered oldest first, whatever their
            ' version.
            If tr <> 0 Then Return tr

            ' Quindi occorre comparare il nome del modulo, usando una stringa vuota per il modulo non specificato
            txtSelf = If(ModuleName Is Nothing, "", ModuleName)
            ' Nothing is treated as "", so items with no module sort before every named module on
            ' the same date. String.CompareTo is culture-sensitive.
            txtObj = If(cList.ModuleName Is Nothing, "", cList.ModuleName)
            tr = txtSelf.CompareTo(txtObj)
            If tr <> 0 Then Return tr

            ' Quindi occorre comparare per versione
            tr = Me.Version.CompareTo(cList.Version)
            ' Index is the last tie-breaker. LoadStream sets it to the set's count at read time,
            ' so headers that match on date, module and version stay distinct and keep their file
            ' order.
            If tr <> 0 Then Return tr

            ' In fine comparo la riga di lettura del file, per confrontare gli ordini di arrivo delle linee
            Return Me.Index.CompareTo(cList.Index)
        End Function

    End Class

    ''' <summary>
    ''' A set of changelog items, always enumerated in ChangeLogItem.CompareTo order. Every filter
    ''' builds a new set and leaves this one unchanged.
    ''' </summary>
    Public Class ChangeLogInfo
        Inherits SortedSet(Of ZENMEFEN.ChangeLog.ChangeLogItem)

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Opens the file read-only, allowing other readers, and closes it after parsing, including
        ''' when parsing throws.
        ''' </summary>
        Public Shared Function LoadFile(ByVal Filename As String, Optional ByVal DefaultModuleName As String = Nothing) As ChangeLogInfo
            Using s As Stream = New FileStream(Filename, FileMode.Open, FileAccess.Read, FileShare.Read)
                Return LoadStream(s, DefaultModuleName)
            End Using
        End Function

        ''' <summary>
        ''' Parses line by line. An unindented line starts a new item; an indented line is trimmed
        ''' and dispatched by its first character. A line such as "  [BugFix] text" becomes a typed
        ''' line, "  - text" an unspecified one, "  # note" a comment on the last line, and any
        ''' other text a continuation of it.
        ''' </summary>
        Public Shared Function LoadStream(ByVal Stream As Stream, Optional ByVal DefaultModuleName As String = Nothing) As ChangeLogInfo
            Dim sr As New StreamReader(Stream), CurrLine As String = Nothing, Changes As New ChangeLogInfo, CurrLineIndex As Integer = 0
            Dim CurrItem As ChangeLogItem = Nothing, CurrLineItem As ChangeLogItemLine = Nothing
            Dim CurrLineSpaceBeforeStarTxt As Boolean = True
            Try
                CurrLine = sr.ReadLine
                ' The first line must be exactly "CHANGELOG"; it is compared case-sensitively and
                ' without trimming.
                If CurrLine <> "CHANGELOG" Then Throw New FormatException("ChangeLog must begin with a ""CHANGELOG"" first line")
                While Not sr.EndOfStream
                    CurrLine = sr.ReadLine
                    If Not CurrLine.StartsWith(" ") Then
                        ' The item Index is the set size before the add, not the line number. It
                        ' serves only as CompareTo's final tie-breaker.
                        CurrItem = New ChangeLogItem(CurrLine, Changes.Count, DefaultModuleName)
                        Changes.Add(CurrItem)
                    Else ' Linea figlia
                        If CurrItem Is Nothing Then Throw New FormatException("Content before a header at line " & (CurrLineIndex + 1))
                        ' Whitespace-only child lines become empty here and are skipped, but still
                        ' advance CurrLineIndex.
                        CurrLine = CurrLine.Trim
                        If CurrLine.Length > 0 Then
                            ' An "XXX" prefix on a child line passes False as the line's last
                            ' constructor argument instead of True. The marker is removed before
                            ' the type is read.
                            If CurrLine.StartsWith("XXX") Then
                                CurrLineSpaceBeforeStarTxt = False
                                CurrLine = CurrLine.Substring(3).TrimStart()
                            Else
                                CurrLineSpaceBeforeStarTxt = True
                            End If
                            Select Case CurrLine.Substring(0, 1)
                                Case "["
                                    ' The search starts after the "[" so the closing bracket is
                                    ' found. The type text between the brackets is mapped by
                                    ' GetChangeLogItemTypeFromStdText, and the rest, left-trimmed,
                                    ' becomes the line text.
                                    Dim i As Integer = CurrLine.IndexOf("]", 1)
                                    If i < 0 Then Throw New FormatException("Typed change line malformatted at line " & (CurrLineIndex + 1) & ": """ + CurrLine + """")
                                    Dim s As String = CurrLine.Substring(1, i - 1)
                                    CurrLineItem = New ChangeLogItemLine(CurrLineIndex, ChangeLogItem.GetChangeLogItemTypeFromStdText(s), CurrLine.Substring(i + 1).TrimStart, Nothing, CurrLineSpaceBeforeStarTxt)
                                    CurrItem.Add(CurrLineItem)
                                Case "-"
                                    CurrLineItem = New ChangeLogItemLine(CurrLineIndex, ChangeLogItemType.NotSpecified, CurrLine.Substring(1).TrimStart, Nothing, CurrLineSpaceBeforeStarTxt)
                                    CurrItem.Add(CurrLineItem)
                                Case "#"
                                    If CurrLineItem Is Nothing Then Throw New FormatException("Comment before a valid content at line " & (CurrLineIndex + 1))
                                    ' Several "#" lines after one change line build up into one
                                    ' comment, joined with CRLF.
                                    If CurrLineItem.Comment Is Nothing Then
                                        CurrLineItem.Comment = ""
                                    Else
                                        CurrLineItem.Comment += vbCrLf
                                    End If
                                    CurrLineItem.Comment += CurrLine.Substring(1).TrimStart
                                Case Else
                                    ' CurrLineItem is the last typed or dashed line read,
                                    ' whichever header it came under. Comments and continuation
                                    ' lines attach to it.
                                    If CurrLineItem Is Nothing Then Throw New FormatException("Line of text not expected at line " & (CurrLineIndex + 1))
                                    CurrLineItem.AddLine(CurrLine)
                            End Select
                        End If
                    End If
                    ' Numbering starts at 0 for the first line after "CHANGELOG", so the reported
                    ' line numbers (index + 1) count from that line.
                    CurrLineIndex += 1
                End While
                Return Changes
            Catch ex As Exception
                ' Every failure, including the FormatExceptions thrown above, is wrapped once more
                ' with the current line number and text. The original error is kept as
                ' InnerException.
                Throw New FormatException("Errore caricamento changelog alla linea " & (CurrLineIndex + 1) & ": """ + CurrLine + """", ex)
            Finally
                ' Disposing the reader also closes the stream passed in by the caller.
                sr.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' The text is encoded as UTF-8 and read back through LoadStream, with no default module
        ''' name.
        ''' </summary>
        Public Shared Function LoadText(ByVal Text As String) As ChangeLogInfo
            Using ms As MemoryStream = New System.IO.MemoryStream(System.Text.Encoding.UTF8.GetBytes(Text))
                Return LoadStream(ms)
            End Using
        End Function

        ''' <summary>
        ''' Carica il changelog in memoria di uno specifico modulo
        ''' </summary>
        ''' <param name="Assembly"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function LoadFromAssembly(ByVal Assembly As System.Reflection.Assembly, Optional ByVal DefaultModuleName As String = Nothing) As ChangeLogInfo
            ' The work is delegated to App.GetChangeLog for the given assembly.
            Return ZENMEFEN.App.GetChangeLog(Assembly, DefaultModuleName)
        End Function

        ''' <summary>
        ''' Carica il changelog in memoria per Assembly da cui viene invocato
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function LoadFromAssembly(Optional ByVal DefaultModuleName As String = Nothing) As ChangeLogInfo
            ' GetCallingAssembly gives the assembly whose code called this method, not this
            ' library's assembly.
            Return ZENMEFEN.App.GetChangeLog(System.Reflection.Assembly.GetCallingAssembly, DefaultModuleName)
        End Function

        ''' <summary>
        ''' Merges another log into this one. SortedSet.Add ignores items that compare equal to an
        ''' item already present, so such items are dropped silently.
        ''' </summary>
        Public Overloads Sub Add(ByVal Log As ChangeLogInfo)
            For Each l In Log
                MyBase.Add(l)
            Next
        End Sub

        ''' <summary>
        ''' FromNextVersion is exclusive and ToVersion inclusive. Example: with 1.0 and 2.0, items
        ''' 1.5 and 2.0 are kept, while 1.0 and 2.1 are dropped. A Nothing bound leaves that side
        ''' open.
        ''' </summary>
        Public Function FilterByVersion(Optional ByVal FromNextVersion As Version = Nothing, Optional ByVal ToVersion As Version = Nothing) As ChangeLogInfo
            Dim r As New ChangeLogInfo
            For Each l In Me
                If FromNextVersion IsNot Nothing AndAlso l.Version <= FromNextVersion Then Continue For
                If ToVersion IsNot Nothing AndAlso l.Version > ToVersion Then Continue For
                r.Add(l)
            Next
            Return r
        End Function

        ''' <summary>
        ''' Same version range as above, and OnlyVisible also drops items whose header carried
        ''' "XXX".
        ''' </summary>
        Public Function FilterByVersion(Optional ByVal FromNextVersion As System.Version = Nothing, Optional ByVal ToVersion As System.Version = Nothing, Optional OnlyVisible As Boolean = False) As ChangeLogInfo
            Dim r As New ChangeLogInfo
            For Each l In Me
                If FromNextVersion IsNot Nothing AndAlso l.Version <= FromNextVersion Then Continue For
                If ToVersion IsNot Nothing AndAlso l.Version > ToVersion Then Continue For
                If OnlyVisible AndAlso Not l.Visible Then Continue For
                r.Add(l)
            Next
            Return r
        End Function

        Public Function FilterByModule(ByVal ModuleName As String, Optional OnlyVisible As Boolean = False) As ChangeLogInfo
            Dim r As New ChangeLogInfo
            For Each l In Me
                ' An empty or Nothing name selects only items without a module. Any other name is
                ' matched ignoring case, so items whose module is Nothing never match it.
                If ModuleName = "" OrElse ModuleName Is Nothing Then
                    If l.ModuleName IsNot Nothing AndAlso l.ModuleName <> "" Then Continue For
                Else
                    If String.Compare(l.ModuleName, ModuleName, True) <> 0 Then Continue For
                End If
                If OnlyVisible AndAlso Not l.Visible Then Continue For
                r.Add(l)
            Next
            Return r
        End Function

        ''' <summary>
        ''' Keeps only items whose header had no "XXX" marker. The visibility of each child line is
        ''' not checked.
        ''' </summary>
        Public Function FilterByVisible() As ChangeLogInfo
            Dim r As New ChangeLogInfo
            For Each l In Me
                If l.Visible Then r.Add(l)
            Next
            Return r
        End Function

        ''' <summary>
        ''' Da utilizzare con prudenza, si rischia di invalidare l'integrità totale dell'informazione
        ''' </summary>
        ''' <param name="Filename"></param>
        ''' <remarks></remarks>
        Public Sub Save(ByVal Filename As String)
            ' FileMode.Create truncates an existing file, so the file then holds only this set's
            ' items, in sorted order.
            Using s As Stream = New System.IO.FileStream(Filename, FileMode.Create, FileAccess.Write, FileShare.None)
                Save(s)
            End Using
        End Sub

        ''' <summary>
        ''' Writes "CHANGELOG" and then each item's SerializedText, which is the layout LoadStream
        ''' expects. Disposing the writer also closes the stream passed in.
        ''' </summary>
        Public Sub Save(ByVal S As System.IO.Stream)
            Using sw As New System.IO.StreamWriter(S)
                sw.WriteLine("CHANGELOG")
                For Each i In Me
                    sw.Write(i.SerializedText)
                Next
                sw.Flush()
                sw.Close()
            End Using
        End Sub

        ''' <summary>
        ''' Restituisce un text col contenuto dei changelogs
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function FormattedText(Optional ByVal IncludeVersion As Boolean = True, Optional ByVal IncludeModuleName As Boolean = True, _
                                 Optional ByVal IncludeDate As Boolean = True, Optional ByVal IncludeLines As Boolean = True, Optional ByVal IncludeChangeTypePrefix As Boolean = True) As String
            ' Uses AppendLine after each item's text, which already ends with a newline, so items
            ' are separated by a blank line.
            Dim b As New StringBuilder
            For Each Item In Me
                b.AppendLine(Item.FormattedText(IncludeVersion, IncludeModuleName, IncludeDate, IncludeLines, IncludeChangeTypePrefix))
            Next
            Return b.ToString
        End Function

        'Restituisce l'elenco dei moduli contemplati dal changelog
        Public Function GetModuleNames() As String()
            ' One entry per item in sort order, so module names repeat and a missing module shows
            ' as "".
            Dim l As New List(Of String)
            For Each Item In Me
                l.Add(If(Item.ModuleName IsNot Nothing, Item.ModuleName, ""))
            Next
            Return l.ToArray
        End Function


        ''' <summary>
        ''' Restituisce un text col contenuto dei changelogs
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function ToString() As String
            ' Uses FormattedText with every part included.
            Return FormattedText()
        End Function

    End Class

End Namespace
