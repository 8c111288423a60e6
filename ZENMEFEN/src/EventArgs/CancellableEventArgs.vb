' Event data with a public, writable Cancel flag that every new instance starts as False.
Namespace EventArguments

    Public Class CancellableEventArgs
        Inherits System.EventArgs

        Public Cancel As Boolean

        Public Sub New()
            MyBase.New()
            Cancel = False
        End Sub

    End Class

End Namespace
