''' <summary>
''' Módul pro přesměrování callbacků, které se mají vykonat, pokud není vyhozena použitelná exception.
''' </summary>
Public Class PWCallBack
    ''' <summary>
    ''' One shared instance is created on the first call. The private constructor forces use of
    ''' Instance.
    ''' </summary>
    Private Shared pInstance As PWCallBack = Nothing
    Public Shared Function Instance() As PWCallBack
        If pInstance Is Nothing Then pInstance = New PWCallBack
        Return pInstance
    End Function
    ''' <summary>
    ''' Event volaný při pokusu o konverzi exception na String np. xml.
    ''' Pokud skript nastaví proměnou ExString na nějaký string, pak bude tato spuštěný script použita
    ''' </summary>
    Public Event ExceptionToString(ByVal e As ExceptionToStringEventArgs)
    ''' <summary>
    ''' Zprostředkovaní události využívané ke konverzi exception na String np. xml
    ''' </summary>
    Friend Function CallExceptionToString(ByVal Ex As Exception, ByVal Level As Integer) As String
        Dim ee As New ExceptionToStringEventArgs(Ex)
        ' Handlers run synchronously in subscription order. When several set ExString, the last
        ' one wins.
        RaiseEvent ExceptionToString(ee)
        ' Nothing means no handler supplied text.
        If ee.ExString IsNot Nothing Then
            ' Every line is indented by Level spaces. For example, Level 2 turns "A" CRLF "B" into
            ' "  A" CRLF "  B". A lone line feed gets no indent.
            Return New String(" "c, Level) & ee.ExString.Replace(vbNewLine, vbNewLine & New String(" "c, Level))
        Else
            Return Nothing
        End If
    End Function

    Public Class ExceptionToStringEventArgs
        Inherits EventArgs
        ''' <summary>
        ''' Exception, která se má obsloužit
        ''' </summary>
        Public ReadOnly Ex As Exception
        Public ExString As String
        ''' <summary>
        ''' Konstruktor obsluhy requeastu
        ''' </summary>
        Friend Sub New(ByVal Ex As Exception)
            Me.Ex = Ex
            Me.ExString = Nothing
        End Sub
    End Class
    ''' <summary>
    ''' Event volaný při pokusu o konverzi exception na String np. xml.
    ''' Pokud skript nastaví proměnou ExMessage na nějaký string, pak bude tato spuštěný script použita
    ''' </summary>
    Public Event GetExceptionMessage(ByVal e As GetExceptionMessageEventArgs)
    ''' <summary>
    ''' Zprostředkovaní události vrácení zprávy exception
    ''' </summary>
    Friend Function CallGetExceptionMessage(ByVal Ex As Exception) As String
        Dim ee As New GetExceptionMessageEventArgs(Ex)
        RaiseEvent GetExceptionMessage(ee)
        ' This returns Nothing when no handler sets ExMessage. No indentation is applied here.
        Return ee.ExMessage
    End Function
    Public Class GetExceptionMessageEventArgs
        Inherits EventArgs
        ''' <summary>
        ''' Exception, která se má obsloužit
        ''' </summary>
        Public ReadOnly Ex As Exception
        Public ExMessage As String
        ''' <summary>
        ''' Konstruktor obsluhy requeastu
        ''' </summary>
        Friend Sub New(ByVal Ex As Exception)
            Me.Ex = Ex
            Me.ExMessage = Nothing
        End Sub
    End Class

    Private Sub New()

    End Sub
End Class
