' Event data carrying one public, writable Boolean result, set from the constructor argument.
Namespace EventArguments

    Public Class BooleanResultEventArgs
        Inherits System.EventArgs

        Public Result As Boolean

        Public Sub New(ByVal Result As Boolean)
            MyBase.New()
            Me.Result = Result
        End Sub
    End Class

End Namespace
