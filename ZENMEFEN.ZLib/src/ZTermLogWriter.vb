''' <summary>
''' Writes the lines a ZTerm queues in LogLines to its log file, ZTerm_ADDRESS_yyyyMMdd.log in
''' LogDirectory, until stopped; lines still queued at the stop are written too.
''' </summary>
Friend Class ZTermLogWriter
    Inherits ThreadBase

    ''' <summary>
    ''' Folder of the terminal log files; by default "Logs" beside the program.
    ''' </summary>
    Public Shared Property LogDirectory As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Logs")

    Private ReadOnly Term As ZTerm

    Public Sub New(ByVal Term As ZTerm)
        MyBase.New()
        Me.Term = Term
    End Sub

    Protected Overrides Sub ThreadProc()
        Do
            Dim Done As Boolean = EndRequest
            WriteQueued()
            If Done Then Exit Do
            System.Threading.Thread.Sleep(250)
        Loop
    End Sub

    Private Sub WriteQueued()
        Dim Line As String = Nothing
        If Term.LogLines.IsEmpty Then Exit Sub
        Dim Address As String = If(Term.Address, "")
        For Each C As Char In IO.Path.GetInvalidFileNameChars()
            Address = Address.Replace(C, "_"c)
        Next
        IO.Directory.CreateDirectory(LogDirectory)
        Using W As New IO.StreamWriter(IO.Path.Combine(LogDirectory, String.Format("ZTerm_{0}_{1:yyyyMMdd}.log", Address, Now)), True)
            While Term.LogLines.TryDequeue(Line)
                W.WriteLine(Line)
            End While
        End Using
    End Sub
End Class
