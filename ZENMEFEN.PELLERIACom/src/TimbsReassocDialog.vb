' Lists time punches that still carry only a raw user code, grouped by code, and lets the operator
' link them to known users in the background. RefreshListView fills the list and sizes the
' progress bar from the same filter the worker later uses. The recover button either starts the
' BackgroundWorker or, while the Recovering flag is set, asks it to cancel. The worker updates all
' rows in one transaction and reports progress by time. RunWorkerCompleted reports the outcome,
' clears the flag, restores the button and reloads the list.
Option Explicit On
Imports System.ComponentModel
Imports ZENMEFEN
Imports ZENMEFEN.Data
Imports ZENMEFEN.Extensions

Public Class TimbsReassocDialog

#Region "Codice di avvio"

    ''' <summary>
    ''' Set only while a recovery runs; it decides whether the button starts or cancels and stops
    ''' the form from closing mid-transaction.
    ''' </summary>
    Private Recovering As Boolean = False

    ''' <summary>
    ''' Refuses to close while the worker is running, so the worker can always finish its commit or
    ''' rollback and the completed handler still has a live form.
    ''' </summary>
    Private Sub TimbsReassocDialog_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        If Recovering Then
            e.Cancel = True
            MessageBox.Show("Impossibile uscire durante un recupero delle timbrature. Annullare prima l'operazione se si desidera uscire prima del termine dell'operazione.", "Operazione in corso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub TimbsReassocDialog_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Try

            UI.RegisterControl(RecoverButton, My.Resources.Spunta32)

            UI.SetFormInScreen(Me)
            UI.RegisterForm(Me)

            ' Keeps the button's idle caption in Tag, because the caption becomes "Annulla" during
            ' a run and RunWorkerCompleted restores it from here.
            RecoverButton.Tag = RecoverButton.Text

            RefreshListView()

        Catch ex As Exception
            ElabEx(ex, "Errore caricamento timbrature orfane")
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the grouped list and resets the progress bar. It is called after load and again
    ''' after every run, so recovered rows, which no longer have a UserCode, drop out.
    ''' </summary>
    Sub RefreshListView()

        ' Sum of NumTimb over all groups, which equals the row count the worker will scan; for
        ' example, groups of 40 and 60 give a Maximum of 100.
        Dim numericTotalTimbs As Integer = 0

        Try

            'Aggiorno lista
            MainListView.Items.Clear()
            MainListView.BeginUpdate()

            For Each dr As DataRow In DM.GetDataTable("SELECT UserCode, COUNT(*) AS NumTimb, MIN(DateTime) AS MinDateTime, MAX(DateTime) AS MaxDateTime FROM Timbs WHERE UserCode IS NOT NULL GROUP BY UserCode ORDER BY UserCode").Rows
                numericTotalTimbs += CInt(dr("NumTimb"))

                Dim lvi As New ListViewItem(New String() {CStr(dr("UserCode")), CInt(dr("NumTimb")).ToString("N0"), CStr(CDate(dr("MinDateTime"))) & " - " & CStr(CDate(dr("MaxDateTime")))})
                ' Tag holds the same code shown in the first column.
                lvi.Tag = CStr(dr("UserCode"))

                MainListView.Items.Add(lvi)

            Next

            'Progress bar
            ProgressBar.Value = 0
            ProgressBar.Maximum = numericTotalTimbs

            'Pulsante di recupero
            RecoverButton.Enabled = MainListView.Items.Count > 0

            'Messagigio nessuna timb da recuperare
            NoTimbsLabel.Visible = (MainListView.Items.Count = 0)

        Catch ex As Exception
            ElabEx(ex, "Errore refresh timbrature orfane")
        Finally
            MainListView.EndUpdate()
        End Try

    End Sub

#End Region

#Region "Recupero timbrature"

    Friend Class RecoverProcessParams
        Public Sub New(Dips As DBUsersList, ConnectionString As String)
            Me.ConnectionString = ConnectionString
            Me.Dips = Dips
        End Sub
        Public Dips As DBUsersList
        Public ConnectionString As String
    End Class

    Friend Class RecoverProcessResults
        Public Sub New(TotalTimbs As Integer, RecoveredTimbs As Integer)
            Me.TotalTimbs = TotalTimbs
            Me.RecoveredTimbs = RecoveredTimbs
        End Sub
        Public TotalTimbs As Integer
        Public RecoveredTimbs As Integer
        Public ReadOnly Property NotRecoveredTimbs As Integer
            Get
                Return TotalTimbs - RecoveredTimbs
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Acts as a toggle keyed on Recovering: the first click starts a run and a click during a run
    ''' requests cancellation.
    ''' </summary>
    Private Sub RecoverButton_Click(sender As System.Object, e As System.EventArgs) Handles RecoverButton.Click

        If Recovering Then

            RecoverButton.Text = "attendere..."
            RecoverButton.Enabled = False
            RecoverButton.Image = Nothing
            ' Cancellation is only a request; the worker notices it at its next row, and the
            ' button stays disabled until RefreshListView re-enables it after completion.
            RecoverBackgroundWorker.CancelAsync()

            Exit Sub

        Else


            RecoverButton.Text = "Annulla"
            RecoverButton.Image = My.Resources.Cancel16

            Recovering = True

            ProgressBar.Value = 0
            ProgressBar.Visible = True

            ' The user list and connection string are handed over as the argument so the worker
            ' builds its own DataMaster instead of sharing the form's connection.
            RecoverBackgroundWorker.RunWorkerAsync(New RecoverProcessParams(DB.GetAllUsers, ConnectionString))

        End If

    End Sub


    ''' <summary>
    ''' Runs off the UI thread, so it touches no controls and talks to the form only through
    ''' ReportProgress and e.Result.
    ''' </summary>
    Private Sub RecoverBackgroundWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles RecoverBackgroundWorker.DoWork

        Dim Params As RecoverProcessParams = CType(e.Argument, RecoverProcessParams)
        Dim DM As DataMaster = Nothing
        Dim selectedUser As DBUserInfo
        Dim process As New RecoverProcessResults(0, 0)
        Dim dtTimbs As DataTable

        Dim sw As New Stopwatch
        ' Progress is throttled by time: a report is sent only after more than 500 ms since the
        ' last one, not after every row.
        Const reportMinMS As Integer = 500
        ' Cumulative count of rows processed, sent as ProgressPercentage; it is an absolute count
        ' matched to ProgressBar.Maximum, not a percentage.
        Dim reportMinI As Integer = 0


        Try

            DM = New DataMaster(Params.ConnectionString, DataMaster.DataProviderEnum.SQLite, 20)

            ' All updates share one transaction, so a cancel or error leaves the table as it was
            ' before the run.
            DM.CreateTransaction()

            dtTimbs = DM.GetDataTable("SELECT * FROM Timbs WHERE UserCode IS NOT NULL")
            process.TotalTimbs = dtTimbs.Rows.Count

            sw.Start()

            For Each theRow As DataRow In dtTimbs.Rows

                ' Throwing here moves control to the OperationCanceledException handler, which
                ' rolls back instead of committing a partial run.
                If RecoverBackgroundWorker.CancellationPending Then Throw New OperationCanceledException


                'E' possibile il fatto che ci siano più dipendenti con stesso codice, ma anche
                'uno stesso dipendente con uno stesso codice a più periodi.

                'Per la prima possibilità non è possibile risolvere automaticamente il problema,
                'sfortunatamente.

                selectedUser = Params.Dips.GetByCode(CStr(theRow("UserCode")), Nothing)

                If selectedUser IsNot Nothing Then
                    ' Stores the user's ID and clears UserCode, which is what removes the row from
                    ' the orphan list. Rows whose code finds no user are left untouched and only
                    ' counted in TotalTimbs.
                    DM.Execute("UPDATE Timbs SET User = " & CStr(selectedUser.ID) & ", UserCode = NULL WHERE ID = " & CStr(CInt(theRow("ID"))))
                    process.RecoveredTimbs += 1
                End If

                reportMinI += 1

                If sw.ElapsedMilliseconds > reportMinMS Then
                    RecoverBackgroundWorker.ReportProgress(reportMinI)
                    sw.Restart()
                End If

            Next

            DM.CommitTransaction()

            e.Result = process

        Catch ex As OperationCanceledException

            If DM IsNot Nothing Then DM.RollBackTransaction()

            ' With e.Cancel set, RunWorkerCompleted sees Cancelled and must not read e.Result.
            e.Cancel = True
            e.Result = Nothing

        Catch ex As Exception
            If DM IsNot Nothing Then DM.RollBackTransaction()
            ' Wrapped exceptions surface as e.Error in RunWorkerCompleted, after the rollback here
            ' and the connection close in Finally.
            Throw New ApplicationException("Errore recupero timbrature: " & ex.Message, ex)
        Finally
            If DM IsNot Nothing Then DM.CloseConnection()
        End Try

    End Sub

    Private Sub RecoverBackgroundWorker_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles RecoverBackgroundWorker.ProgressChanged

        ' Rows added after the last refresh can push the count past the Maximum set there; raising
        ' the Maximum avoids an out-of-range Value.
        If e.ProgressPercentage > ProgressBar.Maximum Then
            ProgressBar.Maximum = e.ProgressPercentage
        End If

        ProgressBar.Value = e.ProgressPercentage

    End Sub
    Private Sub RecoverBackgroundWorker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles RecoverBackgroundWorker.RunWorkerCompleted

        Try

            ' The order of tests matters: reading e.Result throws when the run was cancelled or
            ' failed, so OrElse and AndAlso make sure it is read only when Cancelled is False and
            ' Error is Nothing.
            If e.Cancelled OrElse (e.Error Is Nothing AndAlso e.Result Is Nothing) Then

                MessageBox.Show("Annullato dall'utente", "Operazione annullata", MessageBoxButtons.OK, MessageBoxIcon.Warning)

            ElseIf e.Error IsNot Nothing Then

                ElabEx(e.Error, "Errore durante recupero timbrature. Operazione annullata")

            Else

                If e.Result Is Nothing OrElse e.Result.GetType IsNot GetType(RecoverProcessResults) Then
                    Throw New ArgumentException("Result da thread recupero ti tipo non valido: " & If(e.Result IsNot Nothing, e.Result.GetType.Name, "NULL"))
                End If

                Dim process As RecoverProcessResults = CType(e.Result, RecoverProcessResults)

                ' For example, 120 total and 95 recovered takes the second branch; 0 total, with
                ' nothing left to scan, takes the fourth.
                If process.RecoveredTimbs = process.TotalTimbs AndAlso process.TotalTimbs > 0 Then
                    MessageBox.Show("Recuperate tutte le " & process.TotalTimbs.ToString("N0") & " timbrature non associate!", "Operazione completata", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf process.RecoveredTimbs > 0 AndAlso process.TotalTimbs > 0 Then
                    MessageBox.Show("Recuperate " & process.RecoveredTimbs.ToString("N0") & " timbrature su " & process.TotalTimbs.ToString("N0") & " timbrature non associate presenti.", "Operazione completata", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf process.RecoveredTimbs = 0 AndAlso process.TotalTimbs > 0 Then
                    MessageBox.Show("Nessuna timbratura è stata recuperata delle " & process.TotalTimbs.ToString("N0") & " timbrature non associate presenti.", "Operazione completata", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ElseIf process.TotalTimbs = 0 Then
                    MessageBox.Show("Nessuna timbratura da recuperare!", "Operazione completata", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    MessageBox.Show("Recuperate " & process.RecoveredTimbs.ToString("N0") & " timbrature su " & process.TotalTimbs.ToString("N0") & " timbrature non associate presenti.", "Operazione completata", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            End If

        Catch ex As Exception
            ElabEx(ex, "Errore fine processo recupero timbrature")
        Finally
            ' Runs on every outcome, so the dialog can close again and the list and button reflect
            ' the table after a commit or a rollback.
            Recovering = False
            RecoverButton.Text = CStr(RecoverButton.Tag)
            RecoverButton.Image = My.Resources.Spunta16
            ProgressBar.Visible = False
            RefreshListView()
        End Try

    End Sub


#End Region

    Private Sub ListViewContextMenuStrip_Opening(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles ListViewContextMenuStrip.Opening

        ' Copying is allowed only with exactly one selected row, which keeps SelectedItems(0) in
        ' the click handler valid.
        Dim hasSelItem As Boolean = MainListView.SelectedItems.Count = 1

        CopiaCodiceToolStripMenuItem.Enabled = hasSelItem

    End Sub

    Private Sub CopiaCodiceToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CopiaCodiceToolStripMenuItem.Click

        Try

            ' Text of the item is its first column, the user code.
            Dim userCode As String = MainListView.SelectedItems.Item(0).Text

            Clipboard.Clear()
            Clipboard.SetText(userCode, TextDataFormat.UnicodeText)

        Catch ex As Exception
            ElabEx(ex, "Errore copiando il codice negli appunti")
        End Try

    End Sub

End Class
