' Runs a database upgrade on a background worker while this window shows progress and a running
' log, then shows the window again as a modal dialog so the user can read the outcome. Start sizes
' and centres the form, counts the scripts to run, starts the worker and pumps messages until the
' worker finishes. The worker loads each script from disk or from a 7-Zip package, splits it on GO
' separators, executes each piece and commits according to the transaction level. Before and after
' each script it reports through ProgressChanged, which updates the labels, the progress bar, the
' version reached and the Err_ fields. Cancellation crosses threads through the Cancelled flag,
' the worker's cancellation request and the running command, which is guarded by a lock.
Imports System.Threading
Imports System.ComponentModel
Imports System.IO
Imports SevenZip

''' <summary>
''' Callers read Done, UpdateOK, PostUpdateDBVersion, UpdateElapsedTime and the Err_ fields once
''' Start has returned.
''' </summary>
Friend Class DBUpgradeGUI
    ''' <summary>
    ''' Flipped at the end of each DetailsLink click, so it records whether the log textbox is
    ''' currently expanded.
    ''' </summary>
    Private DetailsVisible As Boolean = False
    Friend DM As DataMaster
    Friend DBUp As DBUpgrade

    ''' <summary>
    ''' Collapsing shrinks the form to its minimum height. Expanding only grows it, to a height
    ''' picked from the working area: an area 600 pixels tall gives 550, and one under 550 gives
    ''' 440.
    ''' </summary>
    Private Sub DetailsLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles DetailsLink.LinkClicked
        If DetailsVisible Then
            'Hide
            DetailsTextbox.Visible = False
            Me.Height = MinimumSize.Height
            DetailsLink.Text = "    Mostra dettagli"
            ' The four leading spaces leave room for the image, so the link starts at 4 and covers
            ' the rest of the text; "    Mostra dettagli" has 19 characters and gives LinkArea(4,
            ' 15).
            DetailsLink.LinkArea = New LinkArea(4, DetailsLink.Text.Length - 4)
            DetailsLink.Image = My.Resources.Espandi
        Else
            'Show
            DetailsTextbox.Visible = True
            Dim Height As Integer
            If Screen.PrimaryScreen.WorkingArea.Height >= 700 Then
                Height = 700
            ElseIf Screen.PrimaryScreen.WorkingArea.Height >= 550 Then
                Height = 550
            Else
                Height = 440
            End If
            DetailsTextbox.Visible = True
            ' A form the user has already made taller than the target keeps its height.
            If Me.Height < Height Then Me.Height = Height
            DetailsLink.Text = "    Nascondi dettagli"
            DetailsLink.LinkArea = New LinkArea(4, DetailsLink.Text.Length - 4)
            DetailsLink.Image = My.Resources.Collassa
        End If
        'Mantengo visibile tutta la form
        If Me.Bottom > Screen.PrimaryScreen.WorkingArea.Bottom Then
            ' Moves the form up by exactly its overflow, so its bottom edge sits on the bottom of
            ' the working area.
            Me.Top = Screen.PrimaryScreen.WorkingArea.Bottom - Me.Height
        End If
        DetailsVisible = Not DetailsVisible
    End Sub

    ''' <summary>
    ''' Set in RunWorkerCompleted; Start itself waits on IsBusy, not on this flag.
    ''' </summary>
    Public Done As Boolean = False

    ''' <summary>
    ''' Blocks the caller for the whole upgrade and the final dialog, and returns UpdateOK once the
    ''' user closes the dialog with OK.
    ''' </summary>
    Public Function Start(ByVal CurrentDBVersion As Integer) As Boolean
        If Screen.PrimaryScreen.WorkingArea.Width >= 800 Then
            Me.Width = 800
        Else
            Me.Width = 640
        End If
        'Mi colloco al centro della schermata
        Me.Location = New Point((Screen.PrimaryScreen.WorkingArea.Width - Me.Width) \ 2, _
            (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) \ 2)
        ' Shown modelessly first, so the DoEvents loop below can repaint the form, deliver
        ' ProgressChanged events and handle Cancel clicks.
        Show()
        Me.CurrentDBVersion = CurrentDBVersion
        ' Starts equal to the current version, so if no script succeeds the caller gets the
        ' unchanged version back.
        Me.PostUpdateDBVersion = CurrentDBVersion
        CurrentVersionLabel.Text = CurrentDBVersion.ToString()
        UpdateVersionLabel.Text = LastUpgradeVersion.ToString
        'Configuro ProgressBar
        ProgressBar.Minimum = 0
        ' One unit for each script; ProgressChanged adds 1 only for each successful script, so a
        ' failed run stops short of Maximum.
        ProgressBar.Maximum = ToDoSteps(CurrentDBVersion)
        DetailsTextbox.AppendText("=========================================" & vbCrLf)
        ' The connection string goes through ConnectionStringForLog, so password entries stay out
        ' of the textbox and the log file.
        DetailsTextbox.AppendText(String.Format("#### {0:dd/MM/yyyy HH.mm.ss} ####{1}INIZIO AGGIORNAMENTO DALLA VERSIONE {2} ALLA VERSIONE {3}{1}Stringa di connessione: {4}{1}{1}", Now, vbCrLf, Me.CurrentDBVersion, LastUpgradeVersion, ConnectionStringForLog()))
        DetailsTextbox.AppendText("=========================================" & vbCrLf)
        'Faccio partire aggiornamento in un thread secondario
        BackgroundWorker.RunWorkerAsync(DBUp)
        ' The worker posts its reports and its completion through the UI thread's message queue,
        ' so this loop's DoEvents is what lets them run while Start is still on the stack.
        Do
            Application.DoEvents()
            'Aspetto che il thread secondario finisca
        Loop While BackgroundWorker.IsBusy
        ' UpdateOK starts True and becomes False only through a stopping error report or a worker
        ' exception; a cancel is reported as an exception, so it also ends here as False.
        If UpdateOK Then
            'OK
            DetailsTextbox.AppendText("=========================================" & vbCrLf)
            DetailsTextbox.AppendText("Aggiornamento dalla versione " & Me.CurrentDBVersion & " alla versione " & _
                LastUpgradeVersion.ToString & " avvenuto con successo." & vbcrlf)
            DetailsTextbox.AppendText("=========================================" & vbCrLf)
        Else
            'Errore
            DetailsTextbox.AppendText("=========================================" & vbCrLf)
            DetailsTextbox.AppendText("Aggiornamento dalla versione " & Me.CurrentDBVersion & " alla versione " & _
                LastUpgradeVersion.ToString & " terminato con errore. La versione attuale è: " & CurrentVersionLabel.Text & "." & vbCrLf)
            DetailsTextbox.AppendText("=========================================" & vbCrLf)
        End If
        'Salvo log su file
        WriteLog()
        Application.DoEvents()
        ProgressBar.Visible = False
        If UpdateOK Then
            StatusLabel.Text = "Aggiornamento terminato correttamente!"
            StatusLabel.BackColor = System.Drawing.Color.LightGreen
        Else
            StatusLabel.Text = "Aggiornamento interrotto con errori."
            StatusLabel.BackColor = System.Drawing.Color.Red
            StatusLabel.ForeColor = System.Drawing.Color.White
            MessageBox.Show("E' stato salvato il log dell'aggiornamento contenente gli errori avvenuti nel seguente " & _
                "file: " & IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, Text & ".log") & ". Si consiglia di " & _
                "inviare tale file all'asistenza tecnica per valutare la procedura da seguire.", _
                "Salvato file di log degli errori", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End If
        ' Turns the window into a result view: Cancel is disabled and OK becomes the way to close
        ' it.
        OKBtn.Visible = True
        CancelBtn.Enabled = False
        Visible = False
        ' A new window for the modal phase: Mono keeps the input of a re-shown form on its old window
        RecreateHandle()
        ' Returns when OKBtn_Click sets DialogResult.
        ShowDialog()
        Return UpdateOK
    End Function

    ''' <summary>
    ''' Parses the connection string into a builder and drops the Password and Pwd keys, so
    ''' "Server=S;Password=P" comes back with only the Server entry.
    ''' </summary>
    Private Function ConnectionStringForLog() As String
        Dim Builder As New System.Data.Common.DbConnectionStringBuilder()
        Builder.ConnectionString = DM.ConnectionString
        Builder.Remove("Password")
        Builder.Remove("Pwd")
        Return Builder.ConnectionString
    End Function

    ''' <summary>
    ''' Upgrades is sorted by ascending version, so the last copied key is the highest version: keys
    ''' 3, 5 and 7 give 7. An empty table gives 0. The keys are copied again on every read.
    ''' </summary>
    Private ReadOnly Property LastUpgradeVersion() As Integer
        Get
            Dim Upgrades As SortedDictionary(Of Integer, SortedDictionary(Of Integer, DBUpgrade.UpgradeInfo)) = DBUp.Upgrades
            If Upgrades.Count > 0 Then
                Dim UpgradeKeys As New ArrayList(Upgrades.Keys)
                'Riverso la Collection in una ArrayList
                LastUpgradeVersion = UpgradeKeys.Item(UpgradeKeys.Count - 1)
            Else
                LastUpgradeVersion = 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Adds up the scripts of every version above CurrentVersion: if the current version is 3,
    ''' version 4 has two scripts and version 5 has one, the result is 3. Every version number in
    ''' that range must be a key of Upgrades, or the dictionary indexer throws.
    ''' </summary>
    Private ReadOnly Property ToDoSteps(ByVal CurrentVersion As Integer) As Integer
        Get
            Dim i, sum As Integer
            sum = 0
            If CurrentVersion < LastUpgradeVersion Then
                For i = CurrentVersion + 1 To LastUpgradeVersion
                    sum += DBUp.Upgrades(i).Count
                Next
                ToDoSteps = sum
            Else
                ' When the database is already at or above the last version, the bar has no steps
                ' and DoWork's version loop does not run.
                ToDoSteps = 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Read by the worker thread before each command and set only by the Cancel button.
    ''' </summary>
    Public Cancelled As Boolean

    ''' <summary>
    ''' Sets the flag, then cancels the command that is running while holding the lock, so the
    ''' worker cannot swap or clear CurrentCommand in between. The worker stops at its next check or
    ''' when the cancelled command fails; either way it goes through rollback and an error report.
    ''' </summary>
    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Cancelled = True
        If BackgroundWorker.IsBusy Then
            SyncLock CurrentCommandSync
                If CurrentCommandRunning AndAlso CurrentCommand IsNot Nothing Then
                    CurrentCommand.Cancel()
                End If
            End SyncLock
            BackgroundWorker.CancelAsync()
        End If
        CancelBtn.Enabled = False
        ' Stays at "Attendere" until RunWorkerCompleted puts back "Annulla".
        CancelBtn.Text = "Attendere"
    End Sub

    ''' <summary>
    ''' The version before the upgrade; DoWork starts its loop at the version after it.
    ''' </summary>
    Protected CurrentDBVersion As Integer
    Public UpdateOK As Boolean = True
    Public UpdateElapsedTime As New TimeSpan(0)
    ''' <summary>
    ''' Shared between the worker and the Cancel handler. Both read and write it inside SyncLock
    ''' CurrentCommandSync, together with CurrentCommandRunning.
    ''' </summary>
    Private CurrentCommand As IDbCommand
    Private CurrentCommandRunning As Boolean = False
    Private CurrentCommandSync As String = ""

    ''' <summary>
    ''' Sent before a script runs. CommandText holds the whole script text, not one GO-separated
    ''' piece.
    ''' </summary>
    Class PreWorkProgress
        Friend Sub New(ByVal Upgrade As DBUpgrade.UpgradeInfo, ByVal CommandText As String)
            Me.Upgrade = Upgrade
            Me.CommandText = CommandText
        End Sub
        Public Upgrade As DBUpgrade.UpgradeInfo
        Public CommandText As String
    End Class

    ''' <summary>
    ''' Sent after a script. The first constructor records a success; the second records a failure,
    ''' and OK is False exactly when Exception was set.
    ''' </summary>
    Class PostWorkProgress
        Friend Sub New(ByVal Upgrade As DBUpgrade.UpgradeInfo, ByVal RecordsAffected As Integer, ByVal ElapsedTime As TimeSpan)
            Me.Upgrade = Upgrade
            Me.RecordsAffected = RecordsAffected
            Exception = Nothing
            Me.ElapsedTime = ElapsedTime
        End Sub
        Friend Sub New(ByVal Upgrade As DBUpgrade.UpgradeInfo, ByVal Ex As Exception, ByVal ElapsedTime As TimeSpan, _
            ByVal StopUpgrade As Boolean, ByVal ErrScriptFilename As String, ByVal ErrCommand As String)
            Me.Upgrade = Upgrade
            RecordsAffected = 0
            Exception = Ex
            Me.StopUpgrade = StopUpgrade
            Me.ErrScriptFilename = ErrScriptFilename
            Me.ErrCommand = ErrCommand
            Me.ElapsedTime = ElapsedTime
        End Sub
        Public Upgrade As DBUpgrade.UpgradeInfo
        Public RecordsAffected As Integer
        Public ElapsedTime As TimeSpan
        Public Exception As Exception
        Public ErrScriptFilename As String
        Public ErrCommand As String
        ''' <summary>
        ''' Every failure report that DoWork sends sets this to True, which is what makes
        ''' ProgressChanged clear UpdateOK.
        ''' </summary>
        Public StopUpgrade As Boolean = False
        Public ReadOnly Property OK() As Boolean
            Get
                Return Exception Is Nothing
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The highest version ProgressChanged counts as reached, following the rules of the
    ''' transaction level.
    ''' </summary>
    Public PostUpdateDBVersion As Integer
    Public Err_Exception As Exception
    Public Err_ScriptFilename As String
    Public Err_Command As String
    ''' <summary>
    ''' Copied from DM.CommandTimeout when the error is reported.
    ''' </summary>
    Public Err_TimeoutSeconds As Integer

    ''' <summary>
    ''' Runs on the worker thread. Each inner SortedDictionary keeps a version's scripts in
    ''' ascending order. Any failure rolls back the open transaction, sends one stopping
    ''' PostWorkProgress and ends the method without rethrowing, so RunWorkerCompleted usually sees
    ''' no error.
    ''' </summary>
    Private Sub BackgroundWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker.DoWork
        Dim Upgrader As DBUpgrade = CType(e.Argument, DBUpgrade)
        Dim Info As DBUpgrade.UpgradeInfo = Nothing
        Dim Script As String
        Dim Version, Order As Integer
        Dim Orders As ArrayList
        Dim StartTime As DateTime
        Dim RecordsAffected As Integer
        Dim Commands() As String
        Dim i As Integer
        Dim CommandText As String = ""
        Try
            For Version = CurrentDBVersion + 1 To LastUpgradeVersion
                ' The keys are copied into a list in ascending order before the loop walks them.
                Orders = New ArrayList(Upgrader.Upgrades(Version).Keys)
                For Each Order In Orders
                    Info = Upgrader.Upgrades(Version)(Order)
                    CommandText = ""
                    ' Loaded before the inner Try, so a missing file or package entry reaches the
                    ' outer Catch, which rolls back and reports it with this Info.
                    Script = LoadScript(Info)
                    BackgroundWorker.ReportProgress(0, New PreWorkProgress(Info, Script))
                    StartTime = Now
                    Try
                        ' Opened lazily whenever none is open. SingleCommands commits after each
                        ' script, SingleVersions after each version and Global once at the end, so
                        ' the next script or version opens a fresh transaction.
                        If Upgrader.TransactionsLevel <> DBUpgrade.TransactionsLevelEnum.NoTransaction AndAlso DM.Transaction Is Nothing Then
                            DM.CreateTransaction(Upgrader.IsolationLevel)
                        End If
                        ' Checked on the whole script before it is split, so a forbidden USE stops
                        ' the script before any of its commands run.
                        CheckUSE(Script)
                        ' A piece ends at a GO that has a line break or a space on each side, and
                        ' matching is case-sensitive. "A" & vbCrLf & "GO" & vbCrLf & "B" gives
                        ' {"A", "B"}, and empty pieces are dropped.
                        Commands = Script.Split(New String() {vbCrLf & "GO" & vbCrLf, vbCrLf & "GO ", " GO" & vbCrLf, " GO "}, StringSplitOptions.RemoveEmptyEntries)
                        For i = 0 To Commands.Length - 1
                            ' Checked between commands only; the exception goes to the Catch
                            ' below, which rolls back and reports it.
                            If Cancelled OrElse BackgroundWorker.CancellationPending Then
                                Throw New DBUpgrade.DBUpgradeException("Aggiornamento annullato dall'utente.")
                            End If
                            CommandText = Commands(i)
                            ' The command and its running flag are set together under the lock, so
                            ' Cancel never sees one without the other.
                            SyncLock CurrentCommandSync
                                CurrentCommand = Upgrader.DM.CreateCommand(CommandText)
                                CurrentCommandRunning = True
                            End SyncLock
                            ' Executed outside the lock, so the Cancel handler can take the lock
                            ' and cancel this command while it runs.
                            RecordsAffected = Upgrader.DM.Execute(CurrentCommand)
                            SyncLock CurrentCommandSync
                                CurrentCommandRunning = False
                                CurrentCommand = Nothing
                            End SyncLock
                        Next
                        If Upgrader.TransactionsLevel = DBUpgrade.TransactionsLevelEnum.SingleCommands Then
                            DM.CommitTransaction()
                        End If
                        ' Reports the record count of the script's last command only.
                        BackgroundWorker.ReportProgress(0, New PostWorkProgress(Info, RecordsAffected, Now.Subtract(StartTime)))
                    Catch ex As Exception
                        ' With SingleCommands, scripts committed earlier stay applied; with
                        ' Global, the whole upgrade so far is undone.
                        DM.RollBackTransaction()
                        BackgroundWorker.ReportProgress(0, New PostWorkProgress(Info, ex, Now.Subtract(StartTime), True, Info.Filename, CommandText))
                        Exit Sub
                    End Try
                Next
                If Upgrader.TransactionsLevel = DBUpgrade.TransactionsLevelEnum.SingleVersions Then
                    DM.CommitTransaction()
                End If
            Next
            If Upgrader.TransactionsLevel = DBUpgrade.TransactionsLevelEnum.[Global] Then
                DM.CommitTransaction()
            End If
        Catch ex As Exception
            ' Clears the shared command state so a later Cancel click finds nothing to cancel.
            CurrentCommandRunning = False
            CurrentCommand = Nothing
            DM.RollBackTransaction()
            ' Info is still Nothing if the failure came before the first script, for example when
            ' Upgrades lacks a version key; the report then has no upgrade and an empty file name.
            ' ProgressChanged's error branch does not touch Upgrade.
            If Info IsNot Nothing Then
                BackgroundWorker.ReportProgress(0, New PostWorkProgress(Info, ex, Now.Subtract(StartTime), True, Info.Filename, CommandText))
            Else
                BackgroundWorker.ReportProgress(0, New PostWorkProgress(Nothing, ex, Now.Subtract(StartTime), True, "", CommandText))
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. LastVersion is a Static local, so it keeps its value between calls on
    ''' this form and adds a separator line whenever the version changes.
    ''' </summary>
    Private Sub BackgroundWorker_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker.ProgressChanged
        Static LastVersion As Integer = -1
        Dim Pre As PreWorkProgress
        Dim Post As PostWorkProgress
        Dim Status As String
        ' Any state that is not a PreWorkProgress is handled as a PostWorkProgress.
        If e.UserState.GetType() Is GetType(PreWorkProgress) Then
            Pre = CType(e.UserState, PreWorkProgress)
            If Pre.Upgrade.Description <> "" Then
                Status = Pre.Upgrade.Description
            Else
                Status = String.Format("Aggiornamento versione {0} ordine {1}...", Pre.Upgrade.Version, Pre.Upgrade.Order)
            End If
            StatusLabel.Text = Status
            With DetailsTextbox
                If LastVersion <> Pre.Upgrade.Version Then
                    .AppendText("---------------------------------------" & vbCrLf)
                    LastVersion = Pre.Upgrade.Version
                End If
                .AppendText(String.Format("{0:dd/MM/yyyy HH.mm.ss} Aggiornamento versione {1}, ordine {2}, descrizione: {3}", Now, Pre.Upgrade.Version, Pre.Upgrade.Order, Pre.Upgrade.Description))
                .AppendText(vbCrLf & vbCrLf)
                .AppendText(String.Format("SQL COMMAND:{0}{1}{0}", vbCrLf, Pre.CommandText))
                .AppendText("Esecuzione...")
            End With
        Else
            Post = CType(e.UserState, PostWorkProgress)
            ' Failed scripts add their time too, so the total covers every report received.
            UpdateElapsedTime = UpdateElapsedTime.Add(Post.ElapsedTime)
            If Post.OK Then
                ' The version counted as reached depends on what is already committed. With no
                ' transaction or one per script, each script is durable: after order 1 of 2 in
                ' version 5 the label reads "5++", and after order 2 it reads "5";
                ' PostUpdateDBVersion is 5 both times. SingleVersions moves only after a version's
                ' last script, and Global only after the last upgrade of all.
                Select Case DBUp.TransactionsLevel
                    Case DBUpgrade.TransactionsLevelEnum.NoTransaction, DBUpgrade.TransactionsLevelEnum.SingleCommands
                        If Post.Upgrade Is DBUp.LastUpgrade(Post.Upgrade.Version) Then
                            CurrentVersionLabel.Text = CStr(Post.Upgrade.Version)
                            PostUpdateDBVersion = Post.Upgrade.Version
                        Else
                            CurrentVersionLabel.Text = CStr(Post.Upgrade.Version) & "++"
                            PostUpdateDBVersion = Post.Upgrade.Version
                        End If
                    Case DBUpgrade.TransactionsLevelEnum.SingleVersions
                        If Post.Upgrade Is DBUp.LastUpgrade(Post.Upgrade.Version) Then
                            CurrentVersionLabel.Text = CStr(Post.Upgrade.Version)
                            PostUpdateDBVersion = Post.Upgrade.Version
                        End If
                    Case DBUpgrade.TransactionsLevelEnum.[Global]
                        If Post.Upgrade Is DBUp.LastUpgrade Then
                            CurrentVersionLabel.Text = CStr(Post.Upgrade.Version)
                            PostUpdateDBVersion = Post.Upgrade.Version
                        End If
                End Select
                ProgressBar.Increment(1)
                With DetailsTextbox
                    .AppendText(String.Format("completata: {0} record modificati, tempo impiegato: {1}", Post.RecordsAffected, _
                        SHA.TimeSpanFormat(Post.ElapsedTime, SHA.TimeSpanSymbols.Short, SHA.TimeSpanPart.Days, SHA.TimeSpanPart.Milliseconds)))
                    .AppendText(vbCrLf & vbCrLf)
                End With
            Else
                ' Kept in public fields so the caller can inspect the failure after Start returns.
                Err_Exception = Post.Exception
                Err_Command = Post.ErrCommand
                Err_ScriptFilename = Post.ErrScriptFilename
                Err_TimeoutSeconds = DM.CommandTimeout
                With DetailsTextbox
                    .AppendText("ERRORE!" & vbCrLf)
                    .AppendText(String.Format("Eccezione:{0}{1}{0}{0}", vbCrLf, SHA.ExceptionToString(Post.Exception)))
                    ' StopUpgrade alone decides whether the failure makes the run unsuccessful.
                    If Post.StopUpgrade Then
                        .AppendText("INTERROTTO UPGRADE")
                        UpdateOK = False
                    Else
                        .AppendText("Upgrade non interrotto")
                    End If
                    .AppendText(vbCrLf & vbCrLf)
                End With
                FriendlyException.Show(Post.Exception, "Si è verificato un errore durante l'esecuzione di un aggiornamento.")
            End If
        End If
        DetailsTextbox.ScrollToCaret()
    End Sub

    ''' <summary>
    ''' e.Error is set only when an exception escapes DoWork's own Catch blocks, for example from
    ''' the rollback inside them.
    ''' </summary>
    Private Sub BackgroundWorker_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker.RunWorkerCompleted
        Done = True
        CancelBtn.Text = "Annulla"
        If e.Error IsNot Nothing Then
            UpdateOK = False
            With DetailsTextbox
                .AppendText("AGGIORNAMENTO TERMINATO CON ERRORE!" & vbCrLf)
                .AppendText(String.Format("Eccezione:{0}{1}{0}{0}", vbCrLf, SHA.ExceptionToString(e.Error)))
                .ScrollToCaret()
            End With
            FriendlyException.Show(e.Error, "Si è verificato un errore non previsto durante l'aggiornamento")
        End If
    End Sub

    ''' <summary>
    ''' Setting DialogResult closes the modal dialog that Start is waiting on.
    ''' </summary>
    Private Sub OKBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBtn.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Carica uno script di aggiornamento. Se è all'interno di un package allora viene prima estratto il file
    ''' in memoria
    ''' </summary>
    Function LoadScript(ByVal UpgradeInfo As DBUpgrade.UpgradeInfo) As String
        ' Filename is a path on disk when PackageFilename is Nothing, and otherwise the name of
        ' the entry inside the package. The reader is closed in Finally even if ReadToEnd throws.
        Dim RW As StreamReader = Nothing
        If UpgradeInfo.PackageFilename Is Nothing Then
            'Script senza package
            Try
                RW = New StreamReader(UpgradeInfo.Filename)
                Return RW.ReadToEnd
            Finally
                If RW IsNot Nothing Then
                    RW.Close()
                    RW.Dispose()
                    RW = Nothing
                End If
            End Try
        Else
            'Script all'interno di un package
            SevenZipModule.SetSevenZipLibPath()
            Using ZipFile As New SevenZipExtractor(UpgradeInfo.PackageFilename)
                Using ScriptStream As New MemoryStream
                    ZipFile.ExtractFile(UpgradeInfo.Filename, ScriptStream)
                    ' ExtractFile leaves the stream positioned at its end; without rewinding,
                    ' ReadToEnd would return an empty string.
                    ScriptStream.Seek(0, SeekOrigin.Begin)
                    Using RW2 As New StreamReader(ScriptStream)
                        Return RW2.ReadToEnd()
                    End Using
                End Using
            End Using
        End If
    End Function

    ''' <summary>
    ''' Appends the full log text to a file in Documents named after the window title, so repeated
    ''' runs accumulate in one file. A write failure is shown to the user and returns False instead
    ''' of throwing.
    ''' </summary>
    Private Function WriteLog() As Boolean
        Dim W As StreamWriter = Nothing
        Dim FullName As String = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, Text & ".log")
        Try
            W = New StreamWriter(FullName, True)
            W.Write(DetailsTextbox.Text)
            W.Flush()
            Return True
        Catch ex As Exception
            FriendlyException.Show(ex, "Errore scrittura log nel file '" & FullName & "'")
            Return False
        Finally
            If W IsNot Nothing Then
                W.Close()
                W = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Looks for "USE " at the very start, after a CR or LF, or between spaces. The text is not
    ''' parsed, so " USE " inside a comment or string literal also throws, and the exception makes
    ''' DoWork roll back and stop.
    ''' </summary>
    Private Sub CheckUSE(ByVal CmdText As String)
        If DBUp.ForbidUSE Then
            If CmdText.IndexOf("USE ") = 0 OrElse CmdText.IndexOf(vbLf & "USE ") >= 0 OrElse _
                CmdText.IndexOf(vbCr & "USE ") >= 0 OrElse CmdText.IndexOf(" USE ") >= 0 Then
                Throw New DBUpgrade.DBUpgradeException("Rilevata la parola chiave USE nello script! Il tipo di upgrade vieta " & _
                    "tale parola chiave.")
            End If
        End If
    End Sub

End Class
