' Recovers punches from a semicolon-separated security file into the database in two background
' passes. The first pass starts on Load and parses the file into one BatchInfo per '#' header
' line, counting the punch lines under each header and their date range, then fills a checkbox
' list. The user checks batches. OK then re-reads the whole file, matches each header to the
' checked batches by reception time and terminal name, and inserts the matching punches in one
' SQLite transaction under a new download batch. The Loading flag keeps bulk check changes from
' toggling OK, and OK changes from starting recovery to closing the dialog once the second pass
' ends.
Imports ZENMEFEN.Data
Imports ZENMEFEN.ZLib

Public Class TimbsRecoverDialog
    ''' <summary>
    ''' One reception batch: identity parsed from a header line, plus the punch count and the
    ''' earliest and latest punch times gathered by SetTimbDateTime while the lines under that
    ''' header are read.
    ''' </summary>
    Private Class BatchInfo
        Public ReadOnly TermID As Integer
        Public ReadOnly TermName As String
        Public ReadOnly RXDateTime As DateTime
        ''' <summary>
        ''' MaxValue and MinValue act as sentinels for "no punch yet"; SetTimbDateTime,
        ''' ContainsTimbs and TimbDatesInterval all test against them.
        ''' </summary>
        Public MinDateTime As DateTime = DateTime.MaxValue
        Public MaxDateTime As DateTime = DateTime.MinValue
        Public TimbCount As Integer = 0
        ''' <summary>
        ''' Parses a header such as '# Ricezione terminale "Gate" ID = 12. Data/ora: &lt;date
        ''' time&gt;'. A missing '#', terminal name, closing quote or reception time throws
        ''' ApplicationException, as does a time that won't parse. A missing or non-numeric ID only
        ''' gives TermID = 0.
        ''' </summary>
        Public Sub New(Line As String)
            Dim ix1, ix2 As Integer
            Dim itCulture As Globalization.CultureInfo = Globalization.CultureInfo.GetCultureInfo("it-IT")
            If Not Line.StartsWith("#"c) Then Throw New ApplicationException(String.Format(My.Resources.Lang.MalformedLineDontStartWith, Line, "#"))
            ' 21 is the length of the searched text including its opening quote, so ix1 + 21 is
            ' the first character of the name. A result below 1 means not found, since position 0
            ' holds the '#'.
            ix1 = Line.IndexOf("Ricezione terminale """)
            If ix1 < 1 Then
                ' Provo "Ricezione terminale (USB)". Errore trovato 11-11-2016
                ix1 = Line.IndexOf("Ricezione terminale (USB) """)
                ' 27 is the length of the USB variant with its opening quote, so here too the name
                ' runs from just after that quote to the next quote.
                If ix1 >= 1 Then
                    ix2 = Line.IndexOf(""""c, ix1 + 27)
                    If ix2 < 0 Then Throw New ApplicationException(String.Format(My.Resources.Lang.MalformedLineEndApix, Line))
                    TermName = Line.Substring(ix1 + 27, ix2 - ix1 - 27)
                Else
                    Throw New ApplicationException(String.Format(My.Resources.Lang.MalformedLineDeviceNameNotFound, Line))
                End If
            Else
                ix2 = Line.IndexOf(""""c, ix1 + 21)
                If ix2 < 0 Then Throw New ApplicationException(String.Format(My.Resources.Lang.MalformedLineEndApix, Line))
                TermName = Line.Substring(ix1 + 21, ix2 - ix1 - 21)
            End If
            ' The ID search starts after the name's closing quote. With 'ID = 12.' the digits
            ' start at ix1 + 5 and the '.' sits at ix1 + 7, giving a length of 2, so "12" is
            ' parsed.
            ix1 = Line.IndexOf("ID = ", ix2 + 1)
            If ix1 > 0 Then
                ix2 = Line.IndexOf("."c, ix1 + 4)
                If Not Integer.TryParse(Line.Substring(ix1 + 5, ix2 - ix1 - 5), TermID) Then
                    TermID = 0
                End If
            Else
                TermID = 0
            End If
            ' The time search starts after the '.' that ends the ID, or after the closing quote
            ' when there is no ID. Everything after the 10-character 'Data/ora: ' up to the end of
            ' the line is parsed with it-IT rules.
            ix1 = Line.IndexOf("Data/ora: ", ix2 + 1)
            If ix1 < 0 Then Throw New ApplicationException(String.Format(My.Resources.Lang.MalformedLineDateTimeNotFound, Line))
            If Not Date.TryParse(Line.Substring(ix1 + 10), itCulture, Globalization.DateTimeStyles.None, RXDateTime) Then
                Throw New ApplicationException(String.Format(My.Resources.Lang.MalformedLineDateTimeNotCorrect, Line))
            End If
        End Sub
        ''' <summary>
        ''' Widens the batch's date range to include one punch and counts it. The first call
        ''' replaces both sentinels, so a single punch at 08:00 makes Min and Max both 08:00; a
        ''' later 07:30 then moves only Min.
        ''' </summary>
        Public Sub SetTimbDateTime(DateTime As Date)
            If Date.Compare(MinDateTime, Date.MaxValue) = 0 OrElse Date.Compare(DateTime, MinDateTime) < 0 Then MinDateTime = DateTime
            If Date.Compare(MaxDateTime, Date.MinValue) = 0 OrElse Date.Compare(DateTime, MaxDateTime) > 0 Then MaxDateTime = DateTime
            TimbCount += 1
        End Sub
        ''' <summary>
        ''' True once SetTimbDateTime has run at least once; a header with no parsable punch lines
        ''' keeps both sentinels.
        ''' </summary>
        Public ReadOnly Property ContainsTimbs As Boolean
            Get
                Return Date.Compare(MinDateTime, Date.MaxValue) <> 0 AndAlso Date.Compare(MaxDateTime, Date.MinValue) <> 0
            End Get
        End Property
        ''' <summary>
        ''' Builds "min - max" with the current culture's short "g" pattern and writes "---" for a
        ''' side still at its sentinel, so an empty batch shows "--- - ---".
        ''' </summary>
        Public ReadOnly Property TimbDatesInterval As String
            Get
                Dim sb As New System.Text.StringBuilder
                If Date.Compare(MinDateTime, Date.MaxValue) < 0 Then
                    sb.Append(MinDateTime.ToString("g"))
                Else
                    sb.Append("---")
                End If
                sb.Append(" - ")
                If Date.Compare(MaxDateTime, Date.MinValue) > 0 Then
                    sb.Append(MaxDateTime.ToString("g"))
                Else
                    sb.Append("---")
                End If
                Return sb.ToString
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Holds either the full list from the reading pass or the user's checked subset handed to the
    ''' recovery pass.
    ''' </summary>
    Private Class BatchesList
        Inherits List(Of BatchInfo)
        Public Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' Sum of the per-batch punch counts from the reading pass; the recovery pass uses it as
        ''' the progress bar's total.
        ''' </summary>
        Public ReadOnly Property TotalTimbs As Integer
            Get
                Dim total As Integer = 0
                For Each item As BatchInfo In Me
                    total += item.TimbCount
                Next
                Return total
            End Get
        End Property
        ''' <summary>
        ''' Batch identity here is reception time plus terminal name only, and TermID is not
        ''' compared. The linear scan runs once per header during recovery.
        ''' </summary>
        Public Function ContainsBatch(Batch As BatchInfo) As Boolean
            For Each item As BatchInfo In Me
                If Date.Compare(item.RXDateTime, Batch.RXDateTime) = 0 AndAlso item.TermName = Batch.TermName Then Return True
            Next
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Carries everything the recovery worker needs. It is built in OKBtn_Click on the UI thread,
    ''' so DB.GetAllUsers runs there and the worker only looks users up in the loaded list.
    ''' </summary>
    Private Class RecoverStartInfo
        Public SecurityTimbsFilename As String
        Public Dips As DBUsersList
        Public Batches As BatchesList
        Public Sub New(SecurityTimbsFilename As String, Batches As BatchesList)
            Me.Dips = DB.GetAllUsers()
            Me.SecurityTimbsFilename = SecurityTimbsFilename
            Me.Batches = Batches
        End Sub
    End Class
    ''' <summary>
    ''' Outcome counters of a completed recovery run: each punch line that passes the field and date
    ''' checks is counted in exactly one of the three.
    ''' </summary>
    Public Class RecoverResultInfo
        Public ImportedTimbs As Integer = 0
        Public DuplicatedTimbs As Integer = 0
        Public DipNotFoundTimbs As Integer = 0
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Punches handled so far, reported as progress against BatchesList.TotalTimbs.
        ''' </summary>
        Public ReadOnly Property TotalTimbs As Integer
            Get
                Return ImportedTimbs + DuplicatedTimbs + DipNotFoundTimbs
            End Get
        End Property
    End Class
    Public Class RecoverProgressInfo
        Public TimbIndex As Integer
        Public TimbCount As Integer
        Public Sub New(TimbIndex As Integer, TimbCount As Integer)
            Me.TimbIndex = TimbIndex
            Me.TimbCount = TimbCount
        End Sub
    End Class

    ''' <summary>
    ''' Both passes read this same file: the first gets it as the worker argument, the second inside
    ''' RecoverStartInfo.
    ''' </summary>
    Private SecurityTimbsFilename As String = IO.Path.Combine(DataPath, "SecurityZTerms.txt")
    ''' <summary>
    ''' Starts True so that ItemChecked events raised while the form initializes can't change OK;
    ''' each bulk check operation sets it True and resets it in Finally.
    ''' </summary>
    Private Loading As Boolean = True
    ''' <summary>
    ''' Requests cancellation of whichever worker is running and closes the dialog with Cancel at
    ''' once. The recovery worker notices the request between lines and rolls its transaction back.
    ''' </summary>
    Private Sub CancelBtn_Click(sender As Object, e As EventArgs) Handles CancelBtn.Click
        If ReadBackgroundWorker.IsBusy Then
            ReadBackgroundWorker.CancelAsync()
        ElseIf RecoverBackgroundWorker.IsBusy Then
            RecoverBackgroundWorker.CancelAsync()
        End If
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
    ''' <summary>
    ''' Shows the selection panel and starts the reading pass on the security file; Loading is
    ''' cleared in Finally even if setup throws.
    ''' </summary>
    Private Sub TimbsRecoverDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            UI.RegisterControl(Me.OKBtn, My.Resources.Spunta64)
            UI.RegisterControl(Me.CancelBtn, My.Resources.Cancel64)
            UI.CenterParent(ReadingLabel)
            UI.SetFormInScreen(Me)
            UI.RegisterForm(Me)
            RecoverPanel.Visible = False
            SelectionPanel.Visible = True
            ReadBackgroundWorker.RunWorkerAsync(SecurityTimbsFilename)
        Finally
            Loading = False
        End Try
    End Sub
    ''' <summary>
    ''' Culture used to parse both header times and punch times in both passes.
    ''' </summary>
    Private itITCulture As Globalization.CultureInfo = Globalization.CultureInfo.GetCultureInfo("it-IT")
    ''' <summary>
    ''' Reading pass, on a worker thread. Lines before the first header are ignored. A punch line
    ''' counts toward its batch only when it has at least three fields and field 2 parses as an
    ''' it-IT date; other lines are skipped silently. The result is a BatchesList, or a message
    ''' string when the file is missing or any line throws, and in that case no batches are listed.
    ''' </summary>
    Private Sub ReadBackgroundWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles ReadBackgroundWorker.DoWork
        Dim res As New BatchesList
        Dim currentBatch As BatchInfo = Nothing
        If Not IO.File.Exists(e.Argument) Then
            e.Result = My.Resources.Lang.NoSecurityTimbFile
            Return
        End If
        Dim sr As New IO.StreamReader(CStr(e.Argument))
        Try
            Do While Not sr.EndOfStream
                Dim line = sr.ReadLine
                If line.StartsWith("#") Then
                    currentBatch = New BatchInfo(line)
                    res.Add(currentBatch)
                Else
                    If currentBatch IsNot Nothing Then
                        Dim tokens As String() = line.Split(";"c)
                        Dim timbDateTime As Date
                        ' A three-field line is enough here, while the recovery pass needs five,
                        ' so the counts shown can exceed what recovery later handles.
                        If tokens.Length >= 3 AndAlso Date.TryParse(tokens(2), itITCulture, Globalization.DateTimeStyles.None, timbDateTime) Then
                            currentBatch.SetTimbDateTime(timbDateTime)
                        End If
                    End If
                End If
            Loop
            e.Result = res
        Catch ex As Exception
            e.Result = String.Format(My.Resources.Lang.ReadingErrorWithDetails, ex.Message)
        Finally
            sr.Close()
            sr.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Fills the list view with one row per batch: reception time, terminal name, punch count with
    ''' group separators, and punch date range. Each row's Tag keeps its BatchInfo so that
    ''' CheckedBatches can get it back. Loading stays True while rows are added, and the view then
    ''' scrolls to the last batch.
    ''' </summary>
    Private Sub LoadBatches(Batches As BatchesList)
        Dim lvi As ListViewItem
        BatchesListView.Items.Clear()
        BatchesListView.BeginUpdate()
        Loading = True
        Try
            For Each Batch In Batches
                lvi = New ListViewItem(New String() {CStr(Batch.RXDateTime), Batch.TermName, Batch.TimbCount.ToString("N0"), Batch.TimbDatesInterval})
                lvi.Tag = Batch
                BatchesListView.Items.Add(lvi)
            Next
        Finally
            Loading = False
            BatchesListView.EndUpdate()
            If BatchesListView.Items.Count > 0 Then BatchesListView.Items(BatchesListView.Items.Count - 1).EnsureVisible()
        End Try
    End Sub
    ''' <summary>
    ''' The result type separates success (BatchesList) from a handled failure (String). OK is left
    ''' disabled in every case; ItemChecked or the bulk check commands enable it once something is
    ''' checked.
    ''' </summary>
    Private Sub ReadBackgroundWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ReadBackgroundWorker.RunWorkerCompleted
        ReadingLabel.Text = My.Resources.Lang.LoadingList : ReadingLabel.Refresh()
        SelectionPanel.Enabled = True
        If e.Error Is Nothing AndAlso TypeOf e.Result Is BatchesList Then
            LoadBatches(e.Result)
        ElseIf e.Error Is Nothing AndAlso TypeOf e.Result Is String Then
            OKBtn.Enabled = False
            MessageBox.Show(e.Result, My.Resources.Lang.ReadingError, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            OKBtn.Enabled = False
            MessageBox.Show(My.Resources.Lang.UnspecifiedError, My.Resources.Lang.ReadingError, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
        ReadingLabel.Text = My.Resources.Lang.ReadingInProgress
        ReadingLabel.Visible = False
        OKBtn.Enabled = False
    End Sub
    ''' <summary>
    ''' Rebuilds a BatchesList from the Tags of the checked rows, in list view order.
    ''' </summary>
    Private ReadOnly Property CheckedBatches As BatchesList
        Get
            Dim result As New BatchesList

            For Each item As ListViewItem In BatchesListView.CheckedItems
                result.Add(CType(item.Tag, BatchInfo))
            Next

            Return result
        End Get
    End Property
    ''' <summary>
    ''' While the selection panel is visible, OK swaps to the recovery panel and starts the recovery
    ''' pass with the checked batches. After RecoverBackgroundWorker_RunWorkerCompleted re-enables
    ''' it, pressing it closes the dialog with OK.
    ''' </summary>
    Private Sub OKBtn_Click(sender As Object, e As EventArgs) Handles OKBtn.Click
        If SelectionPanel.Visible Then
            SelectionPanel.Visible = False
            RecoverPanel.Visible = True
            RecoveringLabel.Text = My.Resources.Lang.PunchesRecoveryInProgress
            RecoveringLabel.Refresh()
            RecoverBackgroundWorker.RunWorkerAsync(New RecoverStartInfo(SecurityTimbsFilename, CheckedBatches))
            OKBtn.Enabled = False
            OKBtn.Refresh()
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub
    ''' <summary>
    ''' Recovery pass. All inserts, including the new download batch record, run in one transaction
    ''' on a fresh SQLite connection, so a cancel or any exception leaves the database unchanged.
    ''' The file is re-read from the start, and punch lines are taken only under headers found among
    ''' the checked batches.
    ''' </summary>
    Private Sub RecoverBackgroundWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles RecoverBackgroundWorker.DoWork
        Dim pass1 As RecoverStartInfo = e.Argument
        If Not IO.File.Exists(pass1.SecurityTimbsFilename) Then
            e.Result = My.Resources.Lang.NoSecurityTimbFile
            Return
        End If
        Dim sr As New IO.StreamReader(pass1.SecurityTimbsFilename)
        Dim currentBatch As BatchInfo = Nothing
        Dim TimbDateTime As Date
        ' Set at each header. Punch lines under an unchecked header, or before the first header,
        ' are skipped.
        Dim acceptTimb As Boolean = False
        Dim dip As DBUserInfo
        Dim sw As New Stopwatch
        Dim result As New RecoverResultInfo
        Dim m As DataMaster = Nothing
        Try
            m = New DataMaster(ConnectionString, DataMaster.DataProviderEnum.ManagedSQLite)
            m.CreateTransaction()

            sw.Start()
            ' Creates the download batch record that every recovered punch is linked to. Its title
            ' uses the environment's user and machine names, with a lower-case "<unknown>" when
            ' either is Nothing.
            Dim batchID As Integer = DB.InsertDownloadBatch(False, String.Format(My.Resources.Lang.RecoveryBatchTitle, If(Environment.UserName, String.Concat("<", My.Resources.Lang.Unknown.ToLower, ">")),
                                                                                 If(Environment.MachineName, String.Concat("<", My.Resources.Lang.Unknown.ToLower, ">"))), m)
            Dim oldBatchID As Integer = batchID
            Dim downloadBatch As New DownloadBatchInfo : downloadBatch.ID = batchID
            Do While Not sr.EndOfStream
                ' Checked once per line; after the rollback, Finally still closes the connection
                ' and the reader.
                If RecoverBackgroundWorker.CancellationPending Then
                    m.RollBackTransaction()
                    e.Cancel = True
                    Return
                End If
                Dim Line As String = sr.ReadLine
                If Line.StartsWith("#"c) Then
                    currentBatch = New BatchInfo(Line)
                    acceptTimb = pass1.Batches.ContainsBatch(currentBatch)
                Else
                    If acceptTimb Then
                        Dim tokens As String() = Line.Split(";"c)
                        ' Fields used: 1 is the user code, 2 the punch time, 3 and 4 numeric
                        ' values for InsertTimb, and 5 an optional attendance type. Lines with
                        ' fewer than five fields or a bad time are skipped and not counted.
                        If tokens.Length >= 5 AndAlso Date.TryParse(tokens(2), itITCulture, Globalization.DateTimeStyles.None, TimbDateTime) Then
                            ' Unknown user codes are counted, and nothing is inserted for them.
                            dip = pass1.Dips.GetByCode(tokens(1))
                            If dip Is Nothing Then
                                result.DipNotFoundTimbs += 1
                            Else
                                Dim attType As AttendanceType
                                ' Field 5 may be a number, converted with CByte, or an
                                ' AttendanceType member name. Anything else, or no field 5 at all,
                                ' gives NotSpecified.
                                If tokens.Count > 5 Then
                                    If IsNumeric(tokens(5)) Then
                                        attType = CType(CByte(tokens(5)), AttendanceType)
                                    ElseIf Not [Enum].TryParse(Of AttendanceType)(tokens(5), attType) Then
                                        attType = AttendanceType.NotSpecified
                                    End If
                                Else
                                    attType = AttendanceType.NotSpecified
                                End If
                                ' CByte and CUInt throw on a non-numeric or out-of-range field 3
                                ' or 4, which aborts and rolls back the whole run.
                                ' The header's ID is the terminal's own ID (its Devices.Code); Timbs.Device holds Devices.ID.
                                Dim newBatchID As Integer = DB.InsertTimb(If(Terms.Devices.GetByCode(CStr(currentBatch.TermID))?.Info().ID, 0), TimbDateTime, dip.ID, Nothing, CByte(tokens(3)), attType, CUInt(tokens(4)), batchID, TimbDirectionEnum.NotSet, Nothing, m)
                                ' INSERT OR IGNORE changed no row for a duplicate (the returned rowid
                                ' can't tell: a new punch's ID may equal the batch ID).
                                If CLng(m.ExecuteScalar("SELECT changes()")) > 0 Then
                                    result.ImportedTimbs += 1
                                Else
                                    result.DuplicatedTimbs += 1
                                End If
                                oldBatchID = newBatchID
                            End If
                            ' Progress is sent only once 200 ms have passed since the last report,
                            ' not once per punch. Since the total comes from the reading pass's
                            ' looser line test, the running count can end below it.
                            If sw.ElapsedMilliseconds >= 200 Then
                                RecoverBackgroundWorker.ReportProgress(0, New RecoverProgressInfo(result.TotalTimbs, pass1.Batches.TotalTimbs))
                                sw.Restart()
                            End If
                        End If
                    End If
                End If
            Loop
            ' The batch record's count is written only when something was imported; otherwise the
            ' record stays as inserted.
            If result.ImportedTimbs > 0 Then
                downloadBatch.TimbCount = result.ImportedTimbs
                DB.UpdateDownloadBatch(downloadBatch, m)
            End If
            m.CommitTransaction()
            e.Result = result
        Catch ex As Exception
            If m IsNot Nothing Then m.RollBackTransaction()
            e.Result = String.Format(My.Resources.Lang.ReadingErrorWithDetails, ex.Message)
        Finally
            If m IsNot Nothing Then m.CloseConnection()
            sr.Close() : sr.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the UI thread and acts only on RecoverProgressInfo payloads.
    ''' </summary>
    Private Sub RecoverBackgroundWorker_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles RecoverBackgroundWorker.ProgressChanged
        Try
            If e.UserState.GetType Is GetType(RecoverProgressInfo) Then
                Dim pref As RecoverProgressInfo = e.UserState
                ' Value is set to TimbIndex + 1, capped at Maximum, because ProgressBar throws when
                ' Value exceeds Maximum. The Catch only beeps, so a progress update never fails the handler.
                If Not (RecoverProgressBar.Maximum = pref.TimbCount) Then RecoverProgressBar.Maximum = pref.TimbCount
                RecoverProgressBar.Value = Math.Min(pref.TimbIndex + 1, RecoverProgressBar.Maximum)
            End If
        Catch ex As Exception
            Beep()
        End Try
    End Sub
    ''' <summary>
    ''' Fills the bar, then reports the outcome unless the run was cancelled, in which case
    ''' CancelBtn_Click has already set DialogResult. Afterwards Cancel is disabled and OK enabled;
    ''' with the selection panel hidden, OK now closes the dialog.
    ''' </summary>
    Private Sub RecoverBackgroundWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles RecoverBackgroundWorker.RunWorkerCompleted
        RecoverProgressBar.Value = RecoverProgressBar.Maximum
        If e.Cancelled Then Return
        If e.Error Is Nothing AndAlso e.Result IsNot Nothing Then
            If e.Result.GetType Is GetType(RecoverResultInfo) Then
                Dim res As RecoverResultInfo = e.Result
                RecoveringLabel.Text = My.Resources.Lang.CompletedOperation
                RecoveringLabel.Refresh()
                ' PunchesRecoveryText receives a line break, then the imported, unknown-user and
                ' duplicate counts, in that order.
                MessageBox.Show(String.Format(My.Resources.Lang.PunchesRecoveryText, vbNewLine, res.ImportedTimbs, res.DipNotFoundTimbs, res.DuplicatedTimbs), My.Resources.Lang.CompletedOperation, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf e.Result.GetType Is GetType(String) Then
                RecoveringLabel.Text = My.Resources.Lang.OperationFailed
                RecoveringLabel.Refresh()
                MessageBox.Show(e.Result, My.Resources.Lang.ErrorExecuting, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Else
            RecoveringLabel.Text = "Operation in not specified status!"
            RecoveringLabel.Refresh()
            MessageBox.Show("Operation with not specified result")
        End If
        CancelBtn.Enabled = False
        OKBtn.Enabled = True
    End Sub
    ''' <summary>
    ''' Keeps OK enabled exactly when at least one batch is checked, ignoring events raised while
    ''' Loading is True.
    ''' </summary>
    Private Sub BatchesListView_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles BatchesListView.ItemChecked
        If Not Loading Then
            Dim enabled As Boolean = (BatchesListView.CheckedItems.Count > 0)
            If Not OKBtn.Enabled = enabled Then OKBtn.Enabled = enabled
        End If
    End Sub

    ''' <summary>
    ''' Loading mutes ItemChecked for each row. OK is set once at the end instead, and only if there
    ''' was a row to check.
    ''' </summary>
    Private Sub SelezionatuttoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelezionatuttoToolStripMenuItem.Click
        Try
            Loading = True
            For Each item As ListViewItem In BatchesListView.Items
                item.Checked = True
            Next
            If BatchesListView.Items.Count > 0 Then OKBtn.Enabled = True
        Catch ex As Exception
            FriendlyException.Show(ex, My.Resources.Lang.ErrorExecuting)
        Finally
            Loading = False
        End Try

    End Sub

    ''' <summary>
    ''' Unchecks every row under Loading, so OK is disabled directly rather than per event.
    ''' </summary>
    Private Sub DeselezionaTuttoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeselezionaTuttoToolStripMenuItem.Click
        Try
            Loading = True
            For Each item As ListViewItem In BatchesListView.Items
                item.Checked = False
            Next
            OKBtn.Enabled = False
        Catch ex As Exception
            FriendlyException.Show(ex, My.Resources.Lang.ErrorExecuting)
        Finally
            Loading = False
        End Try

    End Sub

    ''' <summary>
    ''' Range commands need exactly one selected row as their anchor; mark and unmark work on any
    ''' selection.
    ''' </summary>
    Private Sub BatchesContextMenuStrip_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles BatchesContextMenuStrip.Opening
        Dim SingleSel As Boolean = (BatchesListView.SelectedItems.Count = 1)
        Dim AnySelected As Boolean = (BatchesListView.SelectedItems.Count > 0)
        SelezionaDaQuiInGiuToolStripMenuItem.Enabled = SingleSel
        SelezionaDaQuiInSuToolStripMenuItem.Enabled = SingleSel
        DeselezionaDaQuiInGiuToolStripMenuItem.Enabled = SingleSel
        DeselezionaDaQuiInSuToolStripMenuItem.Enabled = SingleSel
        SegnaElementiSelezionatiToolStripMenuItem.Enabled = AnySelected
        TogliSegnoAgliElementiSelezionatiToolStripMenuItem.Enabled = AnySelected
    End Sub

    ''' <summary>
    ''' Checks rows 0 through the selected row, inclusive. OK follows the selection count, which
    ''' here means the anchor row is now checked.
    ''' </summary>
    Private Sub SelezionaDaQuiInSuToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelezionaDaQuiInSuToolStripMenuItem.Click
        Try
            Loading = True
            For ix As Integer = 0 To BatchesListView.SelectedIndices(0)
                BatchesListView.Items(ix).Checked = True
            Next
        Catch ex As Exception
            FriendlyException.Show(ex, My.Resources.Lang.ErrorExecuting)
        Finally
            Loading = False
            OKBtn.Enabled = (BatchesListView.SelectedIndices.Count > 0)
        End Try
    End Sub

    ''' <summary>
    ''' Unchecks rows 0 through the selected row, inclusive; OK is recomputed from the rows still
    ''' checked.
    ''' </summary>
    Private Sub DeselezionaDaQuiInSuToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeselezionaDaQuiInSuToolStripMenuItem.Click
        Try
            Loading = True
            For ix As Integer = 0 To BatchesListView.SelectedIndices(0)
                BatchesListView.Items(ix).Checked = False
            Next
        Catch ex As Exception
            FriendlyException.Show(ex, My.Resources.Lang.ErrorExecuting)
        Finally
            Loading = False
            OKBtn.Enabled = (BatchesListView.CheckedItems.Count > 0)
        End Try

    End Sub

    ''' <summary>
    ''' Checks the selected row and every row below it; as above, a selection implies at least the
    ''' anchor is checked.
    ''' </summary>
    Private Sub SelezionaDaQuiInGiuToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelezionaDaQuiInGiuToolStripMenuItem.Click
        Try
            Loading = True
            Dim ix0 As Integer = BatchesListView.SelectedIndices(0)
            For ix As Integer = ix0 To BatchesListView.Items.Count - 1
                BatchesListView.Items(ix).Checked = True
            Next
        Catch ex As Exception
            FriendlyException.Show(ex, My.Resources.Lang.ErrorExecuting)
        Finally
            Loading = False
            OKBtn.Enabled = (BatchesListView.SelectedIndices.Count > 0)
        End Try

    End Sub

    ''' <summary>
    ''' Unchecks the selected row and every row below it; OK is recomputed from the rows still
    ''' checked.
    ''' </summary>
    Private Sub DeselezionaDaQuiInGiuToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeselezionaDaQuiInGiuToolStripMenuItem.Click
        Try
            Loading = True
            Dim ix0 As Integer = BatchesListView.SelectedIndices(0)
            For ix As Integer = ix0 To BatchesListView.Items.Count - 1
                BatchesListView.Items(ix).Checked = False
            Next
        Catch ex As Exception
            FriendlyException.Show(ex, My.Resources.Lang.ErrorExecuting)
        Finally
            Loading = False
            OKBtn.Enabled = (BatchesListView.CheckedItems.Count > 0)
        End Try

    End Sub

    ''' <summary>
    ''' Checks every selected row, so any selection leaves at least one row checked and OK can
    ''' follow the selection count.
    ''' </summary>
    Private Sub SegnaElementiSelezionatiToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SegnaElementiSelezionatiToolStripMenuItem.Click
        Try
            Loading = True
            For Each itm As ListViewItem In BatchesListView.SelectedItems
                itm.Checked = True
            Next
        Catch ex As Exception
            FriendlyException.Show(ex, My.Resources.Lang.ErrorExecuting)
        Finally
            Loading = False
            OKBtn.Enabled = (BatchesListView.SelectedIndices.Count > 0)
        End Try

    End Sub

    ''' <summary>
    ''' Unchecks the selected rows; OK follows whatever remains checked.
    ''' </summary>
    Private Sub TogliSegnoAgliElementiSelezionatiToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TogliSegnoAgliElementiSelezionatiToolStripMenuItem.Click
        Try
            Loading = True
            For Each itm As ListViewItem In BatchesListView.SelectedItems
                itm.Checked = False
            Next
        Catch ex As Exception
            FriendlyException.Show(ex, My.Resources.Lang.ErrorExecuting)
        Finally
            Loading = False
            OKBtn.Enabled = (BatchesListView.CheckedItems.Count > 0)
        End Try

    End Sub
End Class
