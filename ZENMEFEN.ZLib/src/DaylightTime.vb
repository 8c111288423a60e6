''' <summary>
''' Month, day, hour and minute of a daylight saving transition, as the terminal keeps it
''' (see ZTerm.EncodeDaylightSavingTime).
''' </summary>
Public Class DaylightTime
    Public ReadOnly Month, Day, Hour, Minute As Integer

    Public Sub New(ByVal Month As Integer, ByVal Day As Integer, ByVal Hour As Integer, ByVal Minute As Integer)
        Me.Month = Month
        Me.Day = Day
        Me.Hour = Hour
        Me.Minute = Minute
    End Sub
End Class
