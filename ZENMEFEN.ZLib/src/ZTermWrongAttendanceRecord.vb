''' <summary>
''' Pairs an exception with the raw bytes it concerns and stamps the local time at which the object
''' was created. ToString formats them as a timestamped hex dump of the bytes, followed by the
''' exception text between start and end marker lines.
''' </summary>
Public Class ZTermWrongAttendanceRecord

    Private _DateTime As Date
    Private _Exception As Exception
    Private _Buffer As Byte()

    Public ReadOnly Property DateTime As Date
        Get
            Return _DateTime
        End Get
    End Property
    Public ReadOnly Property Exception As Exception
        Get
            Return _Exception
        End Get
    End Property
    Public ReadOnly Property Buffer As Byte()
        Get
            Return _Buffer
        End Get
    End Property

    Public Sub New(ByVal [Exception] As Exception, ByVal Buffer As Byte())
        _DateTime = Now
        _Exception = [Exception]
        _Buffer = Buffer
    End Sub


    Public Overrides Function ToString() As String
        Return String.Format("[{0:yyyy-MM-dd HH:mm:ss}] {1}{2}=== ECCEZIONE ==={3}{4}{5}=== FINE ECCEZIONE ===",
                             DateTime, Binary.GetHexStr(Buffer), vbCrLf, vbCrLf, SHA.ExceptionToString([Exception]), vbCrLf)
    End Function

End Class
