Namespace Log
''' <summary>
''' Order matters: members run from Off (0) up to Trace (6), each more verbose than the one before;
''' reordering changes the underlying values.
''' </summary>
Public Enum LogEventLevel
    ''' <summary>
    ''' Don't log
    ''' </summary>
    Off

    ''' <summary>
    ''' App is unusable
    ''' </summary>
    Fatal

    ''' <summary>
    ''' App Error/Exception, no recovery
    ''' </summary>
    [Error]

    ''' <summary>
    ''' App recovered from an Error/Exception
    ''' </summary>
    Warning

    ''' <summary>
    ''' High-level information about app flow
    ''' </summary>
    Info

    ''' <summary>
    ''' Detailed information to be used for debugging
    ''' </summary>
    Debug

    ''' <summary>
    ''' This outputs very detailed information about app operations
    ''' </summary>
    Trace
End Enum
End Namespace
