Partial Public Class ThreadBase

    ''' <summary>The work of the thread; derived classes override it (not called when ExtThreadProc is set)</summary>
    Protected Overridable Sub ThreadProc()
    End Sub

    ''' <summary>The current worker thread</summary>
    Public ReadOnly Property Thread As System.Threading.Thread
        Get
            Return pThread
        End Get
    End Property

End Class
