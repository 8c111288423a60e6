''' <summary>
''' Contract for log sinks with two parallel overload families: Write takes text with optional
''' line-break and header flags, an exception with optional description, or a database command, and
''' WriteLevel takes the same arguments preceded by a LogEventLevel.
''' </summary>
Public Interface ILogWriter

    Overloads Sub Write(ByVal Text As String)
    Overloads Sub Write(ByVal Text As String, ByVal AddCrLf As Boolean)
    Overloads Sub Write(ByVal Text As String, ByVal AddCrLf As Boolean, ByVal AddHeader As Boolean)
    Overloads Sub Write(ByVal Ex As Exception)
    Overloads Sub Write(ByVal Ex As Exception, ByVal Description As String)
    ''' <summary>
    ''' Accepts any ADO.NET IDbCommand, so callers need no provider-specific command type.
    ''' </summary>
    Overloads Sub Write(ByVal CMD As IDbCommand)

    Overloads Sub WriteLevel(ByVal Level As Log.LogEventLevel, ByVal Text As String)
    Overloads Sub WriteLevel(ByVal Level As Log.LogEventLevel, ByVal Text As String, ByVal AddCrLf As Boolean)
    Overloads Sub WriteLevel(ByVal Level As Log.LogEventLevel, ByVal Text As String, ByVal AddCrLf As Boolean, ByVal AddHeader As Boolean)
    Overloads Sub WriteLevel(ByVal Level As Log.LogEventLevel, ByVal Ex As Exception)
    Overloads Sub WriteLevel(ByVal Level As Log.LogEventLevel, ByVal Ex As Exception, ByVal Description As String)
    Overloads Sub WriteLevel(ByVal Level As Log.LogEventLevel, ByVal CMD As IDbCommand)

End Interface
