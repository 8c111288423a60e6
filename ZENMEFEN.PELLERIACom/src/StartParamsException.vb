''' <summary>
''' Exception that keeps its first constructor argument in the public WrongParam field. The three
''' constructors mirror Exception's no-message, message, and message-plus-inner-exception forms.
''' </summary>
Public Class StartParamsException
    Inherits Exception

    Public WrongParam As String

    Public Sub New(ByVal WrongParam As String)
        Me.WrongParam = WrongParam
    End Sub

    Public Sub New(ByVal WrongParam As String, ByVal Message As String)
        MyBase.New(Message)

        Me.WrongParam = WrongParam
    End Sub

    Public Sub New(ByVal WrongParam As String, ByVal Message As String, ByVal InnerException As Exception)
        MyBase.New(Message, InnerException)

        Me.WrongParam = WrongParam
    End Sub

End Class
