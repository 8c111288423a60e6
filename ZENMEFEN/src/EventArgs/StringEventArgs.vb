' Event data carrying one public, writable string field, set from the constructor argument.
Namespace EventArguments

    Public Class StringEventArgs
        Inherits System.EventArgs

        Public [String] As String

        Public Sub New(ByVal [String] As String)
            MyBase.New()
            Me.String = [String]
        End Sub

    End Class

End Namespace
