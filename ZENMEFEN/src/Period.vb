''' <summary>
''' Holds a start and an end date. The span between them is computed on every read rather than
''' stored, so it comes out negative when the end is earlier than the start. Only the StartDate and
''' EndDate setters raise Changed. The constructors write the fields directly and raise nothing.
''' </summary>
Public Class Period
    Protected pStartDate, pEndDate As Date
    Event Changed(ByVal sender As Object, ByVal e As EventArgs)
    Public Sub New()

    End Sub
    Public Sub New(ByVal StartDate As Date, ByVal EndDate As Date)
        pStartDate = StartDate
        pEndDate = EndDate
    End Sub
    Public Sub New(ByVal StartDate As Date, ByVal TimeSpan As TimeSpan)
        pStartDate = StartDate
        pEndDate = StartDate.Add(TimeSpan)
    End Sub
    ''' <summary>
    ''' The end is stored first because the start is derived from it: an end of 10:00 with a span of
    ''' 2 hours gives a start of 08:00.
    ''' </summary>
    Public Sub New(ByVal TimeSpan As TimeSpan, ByVal EndDate As Date)
        pEndDate = EndDate
        pStartDate = pEndDate.Subtract(TimeSpan)
    End Sub
    Public ReadOnly Property TimeSpan As TimeSpan
        Get
            Return pEndDate.Subtract(pStartDate)
        End Get
    End Property
    Public Property StartDate As Date
        Get
            Return pStartDate
        End Get
        Set(ByVal value As Date)
            pStartDate = value
            RaiseEvent Changed(Me, New EventArgs)
        End Set
    End Property
    Public Property EndDate As Date
        Get
            Return pEndDate
        End Get
        Set(ByVal value As Date)
            pEndDate = value
            RaiseEvent Changed(Me, New EventArgs)
        End Set
    End Property
    Public Overrides Function ToString() As String
        Return String.Format("da: {0} a: {1}", pStartDate, pEndDate)
    End Function
End Class
