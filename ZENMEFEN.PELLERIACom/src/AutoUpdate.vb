Imports System.ComponentModel
Imports System.Reflection
Imports ZENMEFEN.WinForms.Dialogs
Imports ZENMEFEN.WinForms
Imports System.Windows.Forms
Imports System.Net
Imports System.IO
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Description
Imports System.ServiceModel.Configuration
Imports System.Threading
Imports ZENMEFEN.Data
Imports ZENMEFEN.PELLERIACom.PWService


Module AutoUpdate

    ''' <summary>
    ''' These hold copies of the flags given to BeginCheckUpdates, because the callback and
    ''' OnCheckUpdates read them after that method has returned. A new check overwrites the values
    ''' of any check still pending.
    ''' </summary>
    Private ForceNotIgnore As Boolean
    Private ShowIfUpToDate As Boolean
    Private ForceUpdate As Boolean
    ''' <summary>
    ''' Starts an asynchronous version check and returns at once; the result arrives in
    ''' EndCheckUpdatesCallBack. On failure, ShowIfUpToDate chooses between an error dialog and a
    ''' log entry. Each failure path here re-enables the menu item and calls OnAfterLoadLastStep,
    ''' which the success path leaves to OnCheckUpdates.
    ''' </summary>
    Public Sub BeginCheckUpdates(ByVal ForceNotIgnore As Boolean, ByVal ShowIfUpToDate As Boolean, ByVal ForceUpdate As Boolean)
        Try
            Dim WCF As New SWUpdatesSoapClient
            Dim LocalVersion As New PWVersion
            AutoUpdate.ForceNotIgnore = ForceNotIgnore
            AutoUpdate.ShowIfUpToDate = ShowIfUpToDate
            AutoUpdate.ForceUpdate = ForceUpdate
            With My.Application.Info.Version
                LocalVersion.Major = .Major
                LocalVersion.Minor = .Minor
                LocalVersion.Revision = .Build
                LocalVersion.Build = .Revision
            End With
            ' The menu item stays disabled while the check runs so a second check cannot be
            ' started from the menu. The completion and failure paths turn it back on.
            MainFrm.ControllaAggiornamentiToolStripMenuItem.Enabled = False
            ' The client itself is passed as the async state so the callback can call
            ' EndCheckUpdates on the same instance that began the request.
            WCF.BeginCheckUpdates(Custom.SoftwareName, LocalVersion, AddressOf EndCheckUpdatesCallBack, WCF)
        Catch ex2 As ServiceModel.ServerTooBusyException
            ' A check with ShowIfUpToDate set gets a dialog; a silent check only logs the busy
            ' server.
            If ShowIfUpToDate Then
                ElabEx(ex2, "Il server degli aggiornamenti è al momento sovraccarico. Ritentare tra qualche minuto.")
            Else
                AddLog(EventType.Error, "Errore di tipo ServerTooBusyException BeginCheckUpdates(ForceNotIgnore:=" & ForceNotIgnore & ", ShowIfUpToDate:=" & ShowIfUpToDate, ex2)
            End If
            MainFrm.ControllaAggiornamentiToolStripMenuItem.Enabled = True
            MainFrm.OnAfterLoadLastStep()
        Catch ex3 As ServiceModel.EndpointNotFoundException
            If ShowIfUpToDate Then
                ElabEx(ex3, "Non è stato possibile contattare il server degli aggiornamenti. Verificare che la connessione ad internet sia attiva e che non ci sia un firewall aziendale che blocchi la comunicazione.")
            Else
                AddLog(EventType.Error, "Errore di tipo EndpointNotFoundException BeginCheckUpdates(ForceNotIgnore:=" & ForceNotIgnore & ", ShowIfUpToDate:=" & ShowIfUpToDate, ex3)
            End If
            MainFrm.ControllaAggiornamentiToolStripMenuItem.Enabled = True
            MainFrm.OnAfterLoadLastStep()
        Catch ex As Exception
            If ShowIfUpToDate Then
                ElabEx(ex, "Errore contattando il server degli aggiornamenti. Verificare che la connessione ad interntet sia attiva, che non ci sia un firewall aziendale che blocca la connessione e riprovare più tardi.")
            Else
                AddLog(EventType.Error, "Errore generico in BeginCheckUpdates(ForceNotIgnore:=" & ForceNotIgnore & ", ShowIfUpToDate:=" & ShowIfUpToDate, ex)
            End If
            MainFrm.ControllaAggiornamentiToolStripMenuItem.Enabled = True
            MainFrm.OnAfterLoadLastStep()
        End Try
    End Sub
    ''' <summary>
    ''' The service client calls this when the request finishes, possibly off the UI thread.
    ''' EndCheckUpdates rethrows any failure of the call, which is reported here; a result goes to
    ''' OnCheckUpdates, which moves itself onto the form's thread.
    ''' </summary>
    Private Sub EndCheckUpdatesCallBack(ByVal AsyncResult As IAsyncResult)
        If AsyncResult.IsCompleted Then
            Dim WCF As SWUpdatesSoapClient = CType(AsyncResult.AsyncState, SWUpdatesSoapClient)
            Try
                OnCheckUpdates(WCF.EndCheckUpdates(AsyncResult))
            Catch ex As Exception
                If ShowIfUpToDate Then
                    ElabEx(ex, "Errore in EndCheckUpdatesCallBack")
                Else
                    AddLog(EventType.Error, "Errore in EndCheckUpdatesCallBack", ex)
                End If
                ' As every other failure of the check: the menu item back and the after-load step
                MainFrm.BeginInvoke(Sub()
                                        MainFrm.ControllaAggiornamentiToolStripMenuItem.Enabled = True
                                        MainFrm.OnAfterLoadLastStep()
                                    End Sub)
            End Try
        End If
    End Sub

    Private Delegate Sub OnCheckUpdatesCompleted(ByVal Res As SoftwareUpdateResultInfo)
    ''' <summary>
    ''' This delegate is created once and reused each time a result has to be posted to the UI
    ''' thread.
    ''' </summary>
    Private ReadOnly OnCheckUpdatesMarshaller As New OnCheckUpdatesCompleted(AddressOf OnCheckUpdates)
    ''' <summary>
    ''' This runs on the UI thread; when called from another thread it reposts itself through
    ''' BeginInvoke and returns. It shows the updates dialog unless the offer is suppressed by an
    ''' ignored version, then re-enables the menu item in Finally.
    ''' </summary>
    Private Sub OnCheckUpdates(ByVal Res As SoftwareUpdateResultInfo)
        ' This stays True unless the user accepts the update; in that case StartUpdate runs and
        ' the Finally block skips OnAfterLoadLastStep.
        Dim AfterLoadAlreadyCalled As Boolean = True
        If MainFrm IsNot Nothing AndAlso MainFrm.InvokeRequired Then
            MainFrm.BeginInvoke(OnCheckUpdatesMarshaller, Res)
            Exit Sub
        End If
        Try
            Dim LastVersionStr As String
            ' The latest version is taken from the last entry of Updates. With no entries the
            ' string stays empty.
            If Res.Updates IsNot Nothing AndAlso Res.Updates.Length > 0 Then
                LastVersionStr = String.Format("{0}.{1}.{2}.{3}", Res.Updates(Res.Updates.Length - 1).Version.Major, Res.Updates(Res.Updates.Length - 1).Version.Minor, Res.Updates(Res.Updates.Length - 1).Version.Revision, Res.Updates(Res.Updates.Length - 1).Version.Build)
            Else
                LastVersionStr = ""
            End If
            If Res IsNot Nothing AndAlso Res.UpdatesAvailable AndAlso (ForceNotIgnore OrElse ForceUpdate OrElse Config.IgnoreUpdateVersion = "" OrElse Config.IgnoreUpdateVersion <> LastVersionStr) Then 'C'è qualche aggiornamento disponibile
                Using Dlg As New UpdatesAvailableDialog(Res)
                    ' ShowDialog blocks until the user chooses; any result other than OK or Ignore
                    ' just closes the dialog.
                    Select Case Dlg.ShowDialog(MainFrm)
                        Case Windows.Forms.DialogResult.OK ' Avvio aggiornamento
                            AfterLoadAlreadyCalled = False
                            ' StartUpdate does not return until the download ends or is cancelled,
                            ' so the Using block and the Finally below wait for it.
                            StartUpdate(Res.DownloadURL)
                        Case Windows.Forms.DialogResult.Ignore ' Non ricordarmelo più
                            ' Only this exact version string is suppressed; a later release gives
                            ' a different string and is offered again.
                            Config.IgnoreUpdateVersion = LastVersionStr
                    End Select
                End Using
            Else ' Tutto aggiornato
                ' A silent check that finds nothing shows nothing. The second line of the message
                ' depends on whether startup checks are on and, if they are not, whether automatic
                ' updating is enabled.
                If ShowIfUpToDate OrElse ForceUpdate Then MessageBox.Show(String.Format("Complimenti, hai già la versione più recente di {0}!{1}", Custom.SoftwareName, If(Config.CheckUpdatesAtStartup, vbCrLf & "Verrai automaticamente notificato all'avvio del programma se presente un aggiornamento.", vbCrLf & "Controlla di nuovo tra qualche tempo" & If(Custom.EnableAutoupdate, " o abilita il controllo automatico all'avvio!", "!"))), Custom.SoftwareName & " è già aggiornato", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            If ShowIfUpToDate Then
                ElabEx(ex, "Errore valutazione informazioni ricevute dal server degli aggiornamenti")
            Else
                AddLog(EventType.Error, "Errore valutazione informazioni ricevute dal server degli aggiornamenti", ex)
            End If
        Finally
            MainFrm.ControllaAggiornamentiToolStripMenuItem.Enabled = True
            If AfterLoadAlreadyCalled Then MainFrm.OnAfterLoadLastStep()
        End Try

    End Sub

    ''' <summary>
    ''' One WebClient serves every download; WithEvents routes its completion and progress events to
    ''' the handlers below.
    ''' </summary>
    Private WithEvents WC As New WebClient
    Private UpdateFilename As String

    ''' <summary>
    ''' This is the non-modal progress dialog of the current download. It is set to Nothing when
    ''' StartUpdate ends, and the event handlers check for that before touching it.
    ''' </summary>
    Private WithEvents DownloadDlg As WaitDialog
    ''' <summary>
    ''' Only the Finally of the completion handler sets this; the message loop in StartUpdate waits
    ''' on it.
    ''' </summary>
    Private UpdateCompleted As Boolean
    Private MustClose As Boolean = False

    ''' <summary>
    ''' Downloads the installer from URL to a fixed file in the temp folder while keeping the UI
    ''' responsive. Running the installer is left to WC_DownloadFileCompleted.
    ''' </summary>
    Public Sub StartUpdate(ByVal URL As String)
        Try
            DownloadDlg = New WaitDialog(MainFrm) With {.Title = "Download aggiornamento in corso...", .Status = "Preparazione aggiornamento..."}
            DownloadDlg.Show()
            UpdateFilename = Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, Custom.SoftwareName & "Update.exe")
            WC.BaseAddress = URL
            ' NoCacheNoStore makes each request fetch the file from the server instead of a cached
            ' copy.
            WC.CachePolicy = New Cache.RequestCachePolicy(System.Net.Cache.RequestCacheLevel.NoCacheNoStore)
            UpdateCompleted = False
            MustClose = False
            WC.DownloadFileAsync(New Uri(URL, UriKind.Absolute), UpdateFilename)
            ' Pumping messages with DoEvents keeps the progress dialog responsive and lets the
            ' marshalled WebClient events run while this method is still on the stack.
            While Not UpdateCompleted
                Application.DoEvents()
                ' On cancel the loop ends without waiting. CancelAsync makes the completion
                ' handler see e.Cancelled and return without running the installer.
                If DownloadDlg.Cancelled Then
                    If Not WC.IsBusy Then Exit While
                    WC.CancelAsync()
                    Exit While
                End If
            End While
        Catch ex As Exception
            ElabEx(ex, "Errore download aggiornamento. Verificare che la connessione ad internet sia funzionante e riprovare tra qualche minuto.")
        Finally
            ' Clearing the reference makes the progress and completion handlers skip dialog
            ' updates that arrive afterwards.
            If DownloadDlg IsNot Nothing Then DownloadDlg.Hide() : DownloadDlg = Nothing
            If MustClose Then MainFrm.Close() 'sono in myApplication_Shutdown quindi per chiudere il form principale uso questo sistema
        End Try
    End Sub

    Private Delegate Sub WC_DownloadFileCompletedDelegate(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    Private ReadOnly WC_DownloadFileCompletedMarshaller As New WC_DownloadFileCompletedDelegate(AddressOf WC_DownloadFileCompleted)
    ''' <summary>
    ''' Handles the end of the download, including cancellation and errors. Its Finally sets
    ''' UpdateCompleted on every path, which releases the wait loop in StartUpdate.
    ''' </summary>
    Private Sub WC_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles WC.DownloadFileCompleted
        If MainFrm IsNot Nothing AndAlso MainFrm.InvokeRequired Then
            MainFrm.BeginInvoke(WC_DownloadFileCompletedMarshaller, sender, e)
            Exit Sub
        End If
        Try
            ' A cancelled download is not run, and the Finally still signals completion.
            If e.Cancelled Then
                Exit Sub
            End If
            If e.Error IsNot Nothing Then
                ElabEx(e.Error, "Errore download aggiornamento. Verificare che la connessione ad internet sia funzionante e riprovare tra qualche minuto.")
                Exit Sub
            End If
            If DownloadDlg IsNot Nothing Then
                DownloadDlg.ProgressEnd()
                DownloadDlg.Status = "Download terminato! Attendere esecuzione..."
                DownloadDlg.Refresh()
            End If
            ' Pumping messages around the pause lets the dialog paint its final status before the
            ' installer starts.
            Application.DoEvents()
            Thread.Sleep(1000) 'Per far capire anche ad un utente frettoloso che è effettivamente finito il download!
            Application.DoEvents()
            ' The file can vanish between download and launch. With UpdatesURL set, the user may
            ' open the manual download page; declining continues to the launch step, whose failure
            ' lands in the Catch.
            If Not File.Exists(UpdateFilename) Then
                If (If(Custom.UpdatesURL, "")).Length > 0 Then
                    If MessageBox.Show(MainFrm, "Il file scaricato è stato cancellato. Potrebbe essere un antivirus in esecuzione che ha rilevato un falso positivo euristico. Vuoi procedere alla pagina web per scaricare manualmente l'aggiornamento?", "Installazione cancellata da altro processo. Scaricare manualmente aggiornamento?", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.OK Then
                        Process.Start(Custom.UpdatesURL)
                        Exit Sub
                    End If
                Else
                    MessageBox.Show(MainFrm, "Il file scaricato è stato cancellato. Potrebbe essere un antivirus in esecuzione che ha rilevato un falso positivo euristico. Contattare il fornitore per ottenere l'installazione aggiornata così da effettuare l'aggiornamento manualmente.", Custom.SoftwareName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            End If
            ' The switches ask for a silent run without message boxes and with closing and
            ' restarting of applications. The log is written to UpdateInstall.log under DataPath.
            Dim pInfo As Process = Process.Start(UpdateFilename, "/SP- /SILENT /SUPPRESSMSGBOXES /LOG=""" & Path.Combine(DataPath, "UpdateInstall.log") & """ /CLOSEAPPLICATIONS /RESTARTAPPLICATIONS")
            ' A Nothing result, or a process that has already exited, counts as a failed start.
            If pInfo Is Nothing OrElse pInfo.HasExited Then
                If (If(Custom.UpdatesURL, "")).Length > 0 Then
                    If MessageBox.Show(MainFrm, "Non è stato possibile avviare l'aggiornamento. Vuoi procedere alla pagina web per scaricarlo manualmente?", "Errore esecuzione aggiornamento. Scaricarlo manualmente?", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.OK Then
                        Process.Start(Custom.UpdatesURL)
                        Exit Sub
                    End If
                Else
                    MessageBox.Show(MainFrm, "Non è stato possibile avviare l'aggiornamento. Contattare il fornitore per ottenere l'installazione aggiornata così da effettuare l'aggiornamento manualmente.", Custom.SoftwareName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If
        Catch ex As Exception
            ' Any error in this handler is logged. When UpdatesURL is set the user is offered the
            ' manual page, and opening it has its own Try so a browser failure is reported
            ' separately.
            If (If(Custom.UpdatesURL, "")).Length > 0 Then
                AddLog(EventType.Error, "Errore download/esecuzione aggiornamento. Richiesta update manuale.", ex)
                If MessageBox.Show(MainFrm, String.Format("Si è verificato il seguente errore avviando l'installazione: {0}.{1}Vuoi procedere alla pagina web per scaricare manualmente l'aggiornamento?", ex.Message, Environment.NewLine), "Errore avvio aggiornamento. Scaricarlo manualmente dal sito web?", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.OK Then
                    Try
                        Process.Start(Custom.UpdatesURL)
                    Catch ex2 As Exception
                        ElabEx(ex2, My.Resources.Lang.ErrorOpeningWebPage)
                    End Try
                End If
            Else
                AddLog(EventType.Error, "Errore download/esecuzione aggiornamento.", ex)
                MessageBox.Show(MainFrm, String.Format("Si è verificato il seguente errore avviando l'aggiornamento: {0}. Contattare l'amministratore di sistema se non si hanno i diritti di installazione e riprovare l'operazione. E' anche possibile contattare il fornitore per ottenere la versione aggiornata dell'installazione così da effettuare manualmente l'operazione.", ex.Message), "Errore avvio aggiornamento", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Finally
            UpdateCompleted = True
        End Try
    End Sub

    Private Delegate Sub WC_DownloadProgressChangedDelegate(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs)
    Private ReadOnly WC_DownloadProgressChangedMarshaller As New WC_DownloadProgressChangedDelegate(AddressOf WC_DownloadProgressChanged)
    ''' <summary>
    ''' Updates the dialog's bar and text as bytes arrive, after moving to the UI thread.
    ''' </summary>
    Private Sub WC_DownloadProgressChanged(ByVal sender As Object, ByVal e As DownloadProgressChangedEventArgs) Handles WC.DownloadProgressChanged
        If MainFrm IsNot Nothing AndAlso MainFrm.InvokeRequired Then
            MainFrm.BeginInvoke(WC_DownloadProgressChangedMarshaller, sender, e)
            Exit Sub
        End If
        Try
            If DownloadDlg Is Nothing Then Exit Sub
            ' CInt on the Long byte counts throws for files over Int32.MaxValue bytes; that lands
            ' in the Catch and is only logged.
            If DownloadDlg.ProgressMax <> e.TotalBytesToReceive Then DownloadDlg.ProgressMax = CInt(e.TotalBytesToReceive)
            DownloadDlg.Progress = CInt(e.BytesReceived)
            ' Counts are shown in MB with one decimal, so 5,242,880 of 20,971,520 bytes reads as
            ' 5.0 MB di 20.0 MB. The decimal separator comes from the current culture.
            DownloadDlg.Status = String.Format("Download in corso... ({0:N1} MB di {1:N1} MB)", e.BytesReceived / (1024 * 1024), e.TotalBytesToReceive / (1024 * 1024))
        Catch ex As Exception
            AddLog(EventType.Error, "Errore in WC_DownloadProgressChanged", ex)
        End Try
    End Sub


End Module
