' Opens a database connection on a background worker so the caller waits only a bounded time and
' gets an exception if the open fails or does not finish. OpenConnection starts the worker, polls
' the Completed flag that ThreadProc sets in its Finally block, then reads Result and Exception.
Imports System.Threading
Imports System.Data.SqlClient

Friend Class QuickFailOpenThread
    Inherits ThreadBase

    Public Connection As IDbConnection
    Public Result As Boolean = False
    Private Completed As Boolean = False
    Private Exception As Exception

    Private Sub New(ByVal Connection As IDbConnection, ByVal Priority As System.Threading.ThreadPriority)
        MyBase.New(Priority)
        Me.Connection = Connection
    End Sub

    Public Shared Sub OpenConnection(ByVal Connection As IDbConnection, Optional ByVal Priority As System.Threading.ThreadPriority = ThreadPriority.Normal)
        Dim qft As New QuickFailOpenThread(Connection, Priority)
        Dim timeout As Integer = Connection.ConnectionTimeout * 1000
        Dim err As String = "timeout"

        Dim sw As New System.Diagnostics.Stopwatch()
        ' Milliseconds: ConnectionTimeout 15 gives 15000, while 0 or 300 and above falls back to
        ' 10000.
        If timeout <= 0 OrElse timeout >= 300000 Then
            timeout = 10000
        End If

        qft.Thread.IsBackground = True
        qft.Start(Priority)

        sw.Start()
        Try
            ' Polls every 10 ms; when time runs out, the worker is left running in the background.
            Do Until qft.Completed
                If sw.ElapsedMilliseconds >= timeout Then
                    Exit Do
                End If
                System.Threading.Thread.Sleep(10)
            Loop
        Catch ex As ThreadAbortException
            err = ex.Message
        End Try
        sw.Stop()

        ' A failed open replaces the default "timeout" text with the worker's error message.
        If Not qft.Exception Is Nothing Then
            err = qft.Exception.Message
        End If

        If Not qft.Result Then
            Throw New DataConnectionTimeoutException(DirectCast(Connection, System.Data.SqlClient.SqlConnection), "Errore connessione database (timeout: " & (timeout \ 1000) & " secondi) - " & err)
        End If
    End Sub

    Protected Overrides Sub ThreadProc()
        Try
            Me.Connection.Open()
            Result = True
        Catch ex As Exception
            ' Kept for the caller, which reports its message rather than rethrowing it.
            Me.Exception = ex
            Result = False
        Finally
            Completed = True
        End Try
    End Sub

    Private Sub QuickFailOpenThread_ThreadException(ByVal sender As Object, ByVal e As ThreadBase.ExceptionEventArgs) Handles MyBase.ThreadException
    End Sub
End Class
