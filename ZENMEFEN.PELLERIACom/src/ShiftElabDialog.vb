' Re-runs shift identification over stored TimbInfo records, for one employee or all of them,
' optionally limited to a date range, on a background worker so the form stays responsive.
' OKBtn_Click checks the choices and packs them into a ParamsInfo. StartElab starts the worker
' with it and locks the controls. DoWork fetches the records and passes each one to
' ShiftElabHelper inside a single transaction, then commits. Progress and completion events update
' the bar and label and unlock the form. When built with AutoProcessAll, Load queues a run over
' all employees and all dates, and a successful run closes the dialog with OK.
Imports ZENMEFEN.Data
Imports ZENMEFEN.WinForms

Public Class ShiftElabDialog
    ''' <summary>
    ''' Read-only worker argument. A UserID of 0 is the dialog's choice for all employees, and a
    ''' Nothing Period means no date limit.
    ''' </summary>
    Private Class ParamsInfo
        Public ReadOnly UserID As Integer
        Public ReadOnly Period As Period
        Public Sub New(UserID As Integer, Period As Period)
            Me.UserID = UserID
            Me.Period = Period
        End Sub
    End Class

    ''' <summary>
    ''' Set only by the second constructor. It makes Load start a full run and makes a successful
    ''' run close the dialog.
    ''' </summary>
    Private AutoProcessAll As Boolean = False

    Public Sub New()
        Me.InitializeComponent()
        ' Stuff generata dal designer va prima della chiamata di InitializeComponent().
    End Sub

    Public Sub New(AutoProcessAll As Boolean)
        Me.InitializeComponent()
        ' Stuff generata dal designer va prima della chiamata di InitializeComponent().
        Me.AutoProcessAll = AutoProcessAll
    End Sub

    Private Sub ShiftElabDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Setting CancelButton gives the button the Cancel result, which would close the dialog
        ' before CancelBtn_Click could wait for a busy run: the handler closes it instead.
        Me.CancelBtn.DialogResult = Windows.Forms.DialogResult.None
        Try
            UI.RegisterControl(Me.OKBtn, My.Resources.Spunta64)
            UI.RegisterControl(Me.CancelBtn, My.Resources.Cancel64)
            UI.SetFormInScreen(Me)
            UI.RegisterForm(Me)

            'Carico i dipendenti
            Dim Users As DBUsersList = DB.GetAllUsers()
            ' The 0 entry goes first, so index 0, selected just below, is the all-employees
            ' default.
            Me.UsersComboBox.Items.Add(New IDText(Of Integer)(0, "TUTTI I DIPENDENTI"))
            For Each User As DBUserInfo In Users
                Me.UsersComboBox.Items.Add(New IDText(Of Integer)(User.ID, User.FullName))
            Next

            Me.UsersComboBox.SelectedIndex = 0

            ' BeginInvoke queues StartElab to run after Load returns, rather than starting the
            ' worker inside the load handler.
            If Me.AutoProcessAll Then _
                Me.BeginInvoke(StartElabMarshaller, New ParamsInfo(0, Nothing))

        Catch ex As Exception
            ElabEx(ex, "Errore inizializzazione campi")
        Finally
            DM.CloseConnection()
        End Try
    End Sub

    'Cambia in base al tipo di requisito
    Private Sub PeriodRadioButtons_CheckedChanged(sender As Object, e As EventArgs) Handles PeriodAllRadioButton.CheckedChanged, PeriodDatesRadioButton.CheckedChanged
        Me.PeriodPanel.Enabled = Me.PeriodDatesRadioButton.Checked
    End Sub

    Private Delegate Sub StartElabDelegate(Selection As ParamsInfo)

    ''' <summary>
    ''' Delegate instance that BeginInvoke needs to call StartElab through the message queue.
    ''' </summary>
    Private StartElabMarshaller As StartElabDelegate = New StartElabDelegate(AddressOf Me.StartElab)
    Private Sub StartElab(Selection As ParamsInfo)
        ' The worker starts before the controls are locked. OKBtn and ParamsPanel stay disabled
        ' until RunWorkerCompleted, so no second RunWorkerAsync can reach a busy worker.
        Me.BackgroundWorker.RunWorkerAsync(Selection)
        Me.ProgressBar.Value = 0
        Me.StatusLabel.Text = "Avvio operazione..."
        Me.StatusPanel.Visible = True
        Me.ParamsPanel.Enabled = False
        Me.OKBtn.Enabled = False
    End Sub

    Private Sub BackgroundWorker_DoWork(sender As Object, e As ComponentModel.DoWorkEventArgs) Handles BackgroundWorker.DoWork
        ' Runs on a worker thread, so it opens its own DataMaster. Every write from SetShiftInfo
        ' goes through this one connection and transaction.
        Dim DM As New DataMaster(ConnectionString, DataMaster.DataProviderEnum.SQLite)
        Dim SHW As New ShiftElabHelper
        Dim Selection As ParamsInfo = DirectCast(e.Argument, ParamsInfo)
        Dim SW As New Stopwatch
        Dim Curr As Integer = 0
        Try
            BackgroundWorker.ReportProgress(0, "Recupero le timbrature da elaborare...")
            Dim AllTimbs As TimbInfoList
            ' Each bound is shifted by Config.VirtualMidnightTime. For example, with a virtual
            ' midnight of 04:00 and days 1 to 2 picked (End = day 3), records run from day 1 04:00
            ' to day 3 04:00.
            AllTimbs = DB.GetTimbs(Selection.UserID,
            If(Selection.Period Is Nothing, Nothing, New Date?(Selection.Period.StartDate + Config.VirtualMidnightTime)),
            If(Selection.Period Is Nothing, Nothing, New Date?(Selection.Period.EndDate + Config.VirtualMidnightTime)),
             0, False)
            DM.CreateTransaction()
            BackgroundWorker.ReportProgress(0, String.Format("Elaborazione timbratura {0:N0} di {1:N0}", 1, AllTimbs.Count))
            SW.Start()
            For Each Tmb As TimbInfo In AllTimbs
                ' Cancellation is checked before each record. Rolling back here leaves no partial
                ' changes, and Finally still closes the connection.
                If BackgroundWorker.CancellationPending Then
                    e.Cancel = True
                    DM.RollBackTransaction()
                    Exit Sub
                End If
                SHW.SetShiftInfo(Tmb, True, DM)
                ' Reports at most about every 200 ms so the UI thread is not flooded with one
                ' message per record.
                If SW.ElapsedMilliseconds >= 200 Then
                    SW.Restart()
                    ' Curr counts the records already done. For example, Curr 250 of 1000 gives
                    ' 25%, with the label reading record 251. An empty list never enters the loop,
                    ' so nothing is divided by zero.
                    BackgroundWorker.ReportProgress(CInt(CSng(Curr) / AllTimbs.Count * 100), String.Format("Elaborazione timbratura {0:N0} di {1:N0} ({2:d})", Curr + 1, AllTimbs.Count, Tmb.DateTime))
                End If
                Curr += 1
            Next
            SW.Stop()
            BackgroundWorker.ReportProgress(0, "Tutte le timbrature sono state elaborate.")
            DM.CommitTransaction()
        Catch ex As Exception
            ' Any failure undoes the whole run. The wrapped exception reaches RunWorkerCompleted
            ' as e.Error.
            DM.RollBackTransaction()
            Throw New ApplicationException("Errore elaborazione. Nessuna modifica è avvenuta.", ex)
        Finally
            DM.CloseConnection()
        End Try
    End Sub

    Private Sub BackgroundWorker_ProgressChanged(sender As Object, e As ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker.ProgressChanged
        If e.ProgressPercentage <> Me.ProgressBar.Value Then
            ' Clamped to Maximum, so an out-of-range percentage cannot make the bar throw.
            Me.ProgressBar.Value = If(e.ProgressPercentage <= Me.ProgressBar.Maximum, e.ProgressPercentage, Me.ProgressBar.Maximum)
        End If
        If e.UserState IsNot Nothing Then
            Me.StatusLabel.Text = CStr(e.UserState)
        End If
    End Sub
    Private Sub BackgroundWorker_RunWorkerCompleted(sender As Object, e As ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker.RunWorkerCompleted
        Dim Ok As Boolean = False
        If e.Cancelled Then
            MessageBox.Show(Me, "Operazione annullata. Nessuna modifica è avvenuta.", "Operazione annullata", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf e.Error IsNot Nothing Then
            ElabEx(e.Error, "Errore elaborazione identificazione turni")
        Else
            Ok = True
            MessageBox.Show(Me, "Operazione completata.", "Operazione completata", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Me.StatusPanel.Visible = False
        Me.ParamsPanel.Enabled = True
        Me.CancelBtn.Text = "Annulla"
        Me.OKBtn.Enabled = True
        Me.CancelBtn.Enabled = True
        ' Only the automatic mode closes on success. A manual run leaves the dialog open for
        ' another selection.
        If Ok AndAlso AutoProcessAll Then Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub CancelBtn_Click(sender As Object, e As EventArgs) Handles CancelBtn.Click
        ' While busy, the click only requests cancellation. The dialog stays open until DoWork
        ' rolls back and RunWorkerCompleted restores the button text; a later click then closes
        ' it.
        If Me.BackgroundWorker.IsBusy Then
            Me.BackgroundWorker.CancelAsync()
            Me.CancelBtn.Text = "attendere..."
            Me.CancelBtn.Enabled = False
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    Private Sub OKBtn_Click(sender As Object, e As EventArgs) Handles OKBtn.Click
        'Controlli sui campi
        If Me.UsersComboBox.SelectedIndex < 0 Then
            MessageBox.Show(Me, "Utente non selezionato correttamente.", "Utente non selezionato", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' Dates are only checked in range mode. Equal dates pass and give a one-day period.
        If Me.PeriodDatesRadioButton.Checked AndAlso Me.FromDateTimePicker.Value > Me.ToDateTimePicker.Value Then
            MessageBox.Show(Me, "Le date non sono in ordine cronologico corretto", "Date non in ordine", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' The pickers give days: the period runs from the start of From to the end of To.
        StartElab(New ParamsInfo(
            IDText(Of Integer).GetSelectedID(Me.UsersComboBox, 0),
            If(Me.PeriodDatesRadioButton.Checked,
            New Period(Me.FromDateTimePicker.Value.Date, Me.ToDateTimePicker.Value.Date.AddDays(1)), Nothing)
            ))
    End Sub

End Class
