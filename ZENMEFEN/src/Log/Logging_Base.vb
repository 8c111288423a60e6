' Defines the shared write pipeline for loggers: LogBase formats and filters messages, and
' subclasses only supply OnWrite, OnFlush and OnClose. Every Write overload ends in a WriteLevel
' overload, which raises ItemWriting, builds the final text with GetBufferToWrite and hands it to
' OnWriteInternal. That step drops the text when the logger is disabled or the level is filtered
' out, otherwise calls OnWrite and then raises ItemWritten with the formatted text.
' LogItemOptionsStructure holds the header, date format and line-ending settings used throughout,
' and LogWriteEventArgs carries the ItemWriting data.
Imports System.Text

Namespace Log

#Region "LogItemOptionsStructure and LogWriteEventArgs"
    Public Class LogItemOptionsStructure
        Public AddHeader As Boolean
        Public DateFormat As String
        Public AddCRLF As Boolean
        Public Sub New(ByVal AddHeader As Boolean, ByVal DateFormat As String, ByVal AddCRLF As Boolean)
            ' An empty DateFormat is rejected as well, since headers format the current time with
            ' it.
            If DateFormat Is Nothing OrElse DateFormat = "" Then Throw New ArgumentNullException("DateFormat")
            Me.AddHeader = AddHeader
            Me.DateFormat = DateFormat
            Me.AddCRLF = AddCRLF
        End Sub
    End Class

    ''' <summary>
    ''' Carries the time, level and text of a message about to be written; LogLevel and Text can
    ''' only be set through the three-argument constructor.
    ''' </summary>
    Public Class LogWriteEventArgs
        Inherits System.EventArgs

        Public DateTime As Date

        Private pLogLevel As LogEventLevel
        Public ReadOnly Property LogLevel() As LogEventLevel
            Get
                Return pLogLevel
            End Get
        End Property

        Private pText As String
        Public ReadOnly Property Text() As String
            Get
                Return pText
            End Get
        End Property

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal DateTime As Date, ByVal LogLevel As LogEventLevel, ByVal Text As String)
            MyBase.New()
            Me.DateTime = DateTime
            Me.pLogLevel = LogLevel
            Me.pText = Text
        End Sub
    End Class

#End Region

    Public MustInherit Class LogBase
        Implements IDisposable


        Public Event ItemWritten(ByVal sender As Object, ByVal e As ZENMEFEN.EventArguments.StringEventArgs)
        Public Event ItemWriting(ByVal sender As Object, ByVal e As LogWriteEventArgs)


#Region "Properties"
        Protected pItemOptions As LogItemOptionsStructure
        ''' <summary>
        ''' Called from both LogBase constructors, so a subclass override runs before the subclass's
        ''' own constructor body and cannot rely on its fields being set. The default turns on
        ''' header and CRLF with a day-first date format.
        ''' </summary>
        Protected Overridable Sub CreateItemOptions()
            pItemOptions = New LogItemOptionsStructure(True, "dd/MM/yyyy HH.mm.ss", True)
        End Sub
        Public ReadOnly Property ItemOptions() As LogItemOptionsStructure
            Get
                Return pItemOptions
            End Get
        End Property

        Public Property Enabled() As Boolean
            Get
                Return pEnabled
            End Get
            Set(ByVal value As Boolean)
                ' Disabling closes the output right away; enabling reopens nothing, and LogFile
                ' reopens lazily in OnWrite.
                pEnabled = value
                If Not value Then OnClose()
            End Set
        End Property

        Protected pEnabled As Boolean = True

        Private pLogLevel As LogEventLevel
        Public Property LogLevel() As LogEventLevel
            Get
                Return pLogLevel
            End Get
            Set(ByVal value As LogEventLevel)
                pLogLevel = value
            End Set
        End Property


#End Region

#Region "New"
        ''' <summary>
        ''' Default level is Info; with the filter in OnWriteInternal, messages whose level value is
        ''' greater than Info's are dropped.
        ''' </summary>
        Public Sub New()
            LogLevel = LogEventLevel.Info
            CreateItemOptions()
        End Sub
        Public Sub New(ByVal Enabled As Boolean)
            pEnabled = Enabled
            LogLevel = LogEventLevel.Info
            CreateItemOptions()
        End Sub
#End Region

#Region "API & Helpers"
        Protected Overridable Sub OnDisposing()
            OnClose()
        End Sub
        Protected Overridable Sub OnItemWritten(ByVal Text As String)
            If Text IsNot Nothing Then RaiseEvent ItemWritten(Me, New ZENMEFEN.EventArguments.StringEventArgs(Text))
        End Sub
        Protected Overridable Sub OnItemWriting(ByVal DateTime As Date, ByVal LogLevel As LogEventLevel, ByVal Text As String)
            If Text IsNot Nothing Then RaiseEvent ItemWriting(Me, New LogWriteEventArgs(DateTime, LogLevel, Text))
        End Sub

        ''' <summary>
        ''' Gatekeeper for every write: a message passes only when the logger is enabled, its
        ''' level's value is not greater than LogLevel's, and the text is not Nothing. ItemWritten
        ''' is raised only after OnWrite returns, so an exception in OnWrite suppresses the event.
        ''' </summary>
        Protected Overridable Sub OnWriteInternal(ByVal Text As String, ByVal Level As LogEventLevel)
            If pEnabled = False Then Exit Sub
            If Level > LogLevel Then Exit Sub
            If Text Is Nothing Then Exit Sub

            OnWrite(Text)
            OnItemWritten(Text)
        End Sub

        Protected MustOverride Sub OnWrite(ByVal Text As String)
        Protected MustOverride Sub OnFlush()
        Protected MustOverride Sub OnClose()

        ''' <summary>
        ''' Three-letter tag placed at the start of each header; values outside the listed levels
        ''' get "???".
        ''' </summary>
        Protected Shared Function GetLevelHeaderString(ByVal Level As LogEventLevel) As String
            Select Case Level
                Case LogEventLevel.Debug
                    Return "DBG"
                Case LogEventLevel.Error
                    Return "ERR"
                Case LogEventLevel.Fatal
                    Return "FAT"
                Case LogEventLevel.Info
                    Return "INF"
                Case LogEventLevel.Off
                    Return "OFF"
                Case LogEventLevel.Trace
                    Return "TRC"
                Case LogEventLevel.Warning
                    Return "WAR"
                Case Else
                    Return "???"
            End Select
        End Function
        ''' <summary>
        ''' The header is the level tag, a bar and the current time, e.g. "WAR| " followed by Now in
        ''' DateFormat.
        ''' </summary>
        Protected Overridable Function GetHeaderToWrite(ByVal Level As LogEventLevel) As String
            Return GetLevelHeaderString(Level) & "| " & Now.ToString(pItemOptions.DateFormat)
        End Function

        Protected Overridable Function GetBufferToWrite(ByVal Level As LogEventLevel, ByVal Text As String) As String
            Return GetBufferToWrite(Level, Text, pItemOptions.AddHeader, pItemOptions.AddCRLF)
        End Function
        ''' <summary>
        ''' Example: level Error, text "disk full" and both flags on give "ERR| &lt;time&gt; disk
        ''' full" plus CRLF; with both flags off the text comes back unchanged.
        ''' </summary>
        Protected Overridable Function GetBufferToWrite(ByVal Level As LogEventLevel, ByVal Text As String, ByVal AddHeader As Boolean, ByVal AddCRLF As Boolean) As String
            If AddHeader Then Text = GetHeaderToWrite(Level) & " " & Text
            If AddCRLF Then Text &= vbCrLf
            Return Text
        End Function
#End Region

#Region "Write"
        'Write (defaults to Info)
        Public Sub Write(ByVal Text As String)
            Write(Text, pItemOptions.AddCRLF, pItemOptions.AddHeader)
        End Sub
        Public Sub Write(ByVal Text As String, ByVal AddCrLf As Boolean)
            Write(Text, AddCrLf, pItemOptions.AddHeader)
        End Sub
        Public Sub Write(ByVal Text As String, ByVal AddCrLf As Boolean, ByVal AddHeader As Boolean)
            WriteLevel(LogEventLevel.Info, Text, AddCrLf, AddHeader)
        End Sub
        Public Sub Write(ByVal Ex As Exception)
            Write(Ex, Nothing)
        End Sub
        Public Sub Write(ByVal Ex As Exception, ByVal Description As String)
            WriteLevel(LogEventLevel.Info, Ex, Description)
        End Sub
        Public Sub Write(ByVal CMD As IDbCommand)
            WriteLevel(LogEventLevel.Info, CMD)
        End Sub

        'WriteLevel
        Public Sub WriteLevel(ByVal Level As LogEventLevel, ByVal Text As String)
            WriteLevel(Level, Text, pItemOptions.AddCRLF, pItemOptions.AddHeader)
        End Sub
        Public Sub WriteLevel(ByVal Level As LogEventLevel, ByVal Text As String, ByVal AddCrLf As Boolean)
            WriteLevel(Level, Text, AddCrLf, pItemOptions.AddHeader)
        End Sub
        ''' <summary>
        ''' ItemWriting gets the raw text and fires before filtering, so it is raised even for a
        ''' disabled logger or a filtered level; ItemWritten gets the formatted text and fires only
        ''' when the text is written.
        ''' </summary>
        Public Sub WriteLevel(ByVal Level As LogEventLevel, ByVal Text As String, ByVal AddCrLf As Boolean, ByVal AddHeader As Boolean)
            OnItemWriting(Now, Level, Text)
            OnWriteInternal(GetBufferToWrite(Level, Text, AddHeader, AddCrLf), Level)
        End Sub
        Public Sub WriteLevel(ByVal Level As LogEventLevel, ByVal Ex As Exception)
            WriteLevel(Level, Ex, Nothing)
        End Sub
        ''' <summary>
        ''' Writes a block: a header line with the exception's type name (always CRLF-terminated),
        ''' an optional description line, a "DETAILS:" line, then the SHA.ExceptionToString output.
        ''' Ex must not be Nothing, since its type name is read first. Unlike the text overload,
        ''' ItemWriting here receives the fully formatted block.
        ''' </summary>
        Public Sub WriteLevel(ByVal Level As LogEventLevel, ByVal Ex As Exception, ByVal Description As String)
            Dim SB As New StringBuilder
            SB.Append(GetBufferToWrite(Level, Ex.GetType.Name, pItemOptions.AddHeader, True))
            If Description IsNot Nothing AndAlso Description <> "" Then SB.AppendLine(Description)
            SB.AppendLine("DETAILS:")
            SB.Append(SHA.ExceptionToString(Ex))
            If pItemOptions.AddCRLF Then SB.Append(vbCrLf)
            OnItemWriting(Now, Level, SB.ToString)
            OnWriteInternal(SB.ToString, Level)
        End Sub
        Public Sub WriteLevel(ByVal Level As LogEventLevel, ByVal CMD As IDbCommand)
            Dim SB As New StringBuilder
            ' The command dump never gets a header whatever AddHeader says, but its title line
            ' always ends with CRLF.
            SB.Append(GetBufferToWrite(Level, "COMMAND DUMP:", False, True))
            SB.Append(SHA.CommandToString(CMD))
            If pItemOptions.AddCRLF Then SB.Append(vbCrLf)
            OnItemWriting(Now, Level, SB.ToString)
            OnWriteInternal(SB.ToString, Level)
        End Sub


#End Region

#Region "Flush & Close"
        ''' <summary>
        ''' Flush and Close just forward to the subclass hooks; Close does not disable the logger,
        ''' so a later write may reopen the output.
        ''' </summary>
        Public Sub Flush()
            OnFlush()
        End Sub
        Public Sub Close()
            OnClose()
        End Sub
#End Region

#Region " IDisposable Support "
        Private disposedValue As Boolean

        ''' <summary>
        ''' OnDisposing, and through it OnClose, runs only on the first call with disposing True;
        ''' disposedValue is set on every call, so Dispose(True) after Dispose(False) does nothing.
        ''' </summary>
        Protected Overloads Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    OnDisposing()
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class
End Namespace
