Option Strict On
Option Explicit On
Option Infer Off
Imports ZENMEFEN.WinForms
Imports ZENMEFEN.WinForms.Dialogs

''' <summary>
''' Starts a remote-assistance executable after the user confirms and enters a matching code, first
''' downloading it with a WebClient if it is not in the Assist subfolder of the data path. The
''' module-level fields are shared between Run, StartDownload and the WebClient event handlers.
''' StartDownload starts an asynchronous download and pumps messages until the completion handler
''' sets DownloadCompleted. That handler launches the tool and sets AssistCorrectlyLaunched, which
''' Run returns. Both handlers re-post themselves to the main form's thread with BeginInvoke.
''' </summary>
Friend Module Assist

  Private WithEvents WC As New Net.WebClient
  Private AssistDirectory As IO.DirectoryInfo
  Private AssistFilename As String
  Private WithEvents DownloadDlg As WaitDialog
  Private DownloadCompleted As Boolean
  Private AssistCorrectlyLaunched As Boolean

  Public Function Run() As Boolean
    If Not Custom.EnableAssist Then Throw New ArgumentException("Non è possibile scaricare tool teleassistenza. E' disabilitata.")
    If MessageBox.Show(MainFrm, My.Resources.Lang.RemoteAssistanceRequests_Text, _
                                My.Resources.Lang.RemoteAssistanceRequest_Title, _
                                MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.OK Then Return False
    Dim AssistCode As String = InputBox2.Show(My.Resources.Lang.RemoteAssistanceCodeRequest_Text, My.Resources.Lang.RemoteAssistanceCodeRequest_Title, "", InputBox2Options.Password)
    If AssistCode Is Nothing Then Return False
    ' String.Compare here is case-sensitive and uses the current culture.
    If String.Compare(AssistCode, GetAssistCode) <> 0 Then
      MessageBox.Show(MainFrm, My.Resources.Lang.RemoteAssistanceWrongCode, My.Resources.Lang.RemoteAssistanceCodeRequest_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
      Return False
    End If
    Try
      ' CreateDirectory returns the existing directory if it is already there.
      AssistDirectory = IO.Directory.CreateDirectory(IO.Path.Combine(DataPath, "Assist"))
      AssistFilename = IO.Path.Combine(AssistDirectory.FullName, "assist.exe")
      ' Reset on every call, so a cancelled or failed download makes Run return False.
      AssistCorrectlyLaunched = False
      If IO.File.Exists(AssistFilename) Then
        If RunInternal() Then AssistCorrectlyLaunched = True
      Else
        StartDownload()
      End If
      Return AssistCorrectlyLaunched
    Catch ex As Exception
      ElabEx(ex, "Errore esecuzione teleassistenza")
      Return False
    End Try
  End Function

  Private Function RunInternal() As Boolean
    ' Process.Start can return Nothing without throwing, and that case offers the manual-download
    ' page instead.
    Dim Proc As Process = Process.Start(New ProcessStartInfo With {.FileName = AssistFilename})
    If Proc Is Nothing Then
      If MessageBox.Show(MainFrm, "Non è stato possibile eseguire il tool di teleassistenza. Vuoi procedere alla pagina web per scaricarlo manualmente?", _
                         "Errore esecuzione tool di teleassistenza. Scaricarlo manualmente?", _
                         MessageBoxButtons.OKCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) = DialogResult.OK Then Process.Start(Custom.ManualAssistURL)
      Return False
    End If
    Return True
  End Function

  Private Sub StartDownload()
    ' A null URL is treated as empty.
    If If(Custom.AssistURL, "").Length = 0 Then Throw New ArgumentException("Non è possibile scaricare tool di teleassistenza: URL non definito")
    Try
      DownloadDlg = New WaitDialog(MainFrm) With {.Title = "Download tool teleassistenza in corso...", .Status = "Preparazione teleassistenza..."}
      DownloadDlg.Show()
      WC.BaseAddress = Custom.AssistURL
      ' No caching, so each download fetches a fresh copy.
      WC.CachePolicy = New Net.Cache.RequestCachePolicy(Net.Cache.RequestCacheLevel.NoCacheNoStore)
      DownloadCompleted = False
      WC.DownloadFileAsync(New Uri(Custom.AssistURL, UriKind.Absolute), AssistFilename)
      ' The loop runs on the UI thread. DoEvents lets the dialog and the marshalled completion
      ' handler run, and that handler's Finally sets DownloadCompleted. On cancel, CancelAsync is
      ' requested and the loop exits without waiting.
      Do Until DownloadCompleted
        Application.DoEvents()
        If DownloadDlg.Cancelled Then
          If Not WC.IsBusy Then Exit Do
          WC.CancelAsync()
          Exit Do
        End If
      Loop
    Catch ex As Exception
      ElabEx(ex, "Errore download tool teleassistenza. Verificare che la connessione ad internet sia funzionante e riprovare tra qualche minuto.")
    Finally
      ' The dialog is hidden and released whether the download ended, failed or was cancelled.
      If DownloadDlg IsNot Nothing Then
        DownloadDlg.Hide()
        DownloadDlg = Nothing
      End If
    End Try
  End Sub

  Private Sub WC_DownloadFileCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs) Handles WC.DownloadFileCompleted
    ' When called from a worker thread, the handler re-posts itself to the UI thread and returns,
    ' and the posted call runs the body.
    If MainFrm IsNot Nothing AndAlso MainFrm.InvokeRequired Then
      MainFrm.BeginInvoke(WC_DownloadFileCompletedMarshaller, sender, e)
      Exit Sub
    End If
    Try
      ' Exit Try still passes through Finally, so the waiting loop is always released.
      If e.Cancelled Then Exit Try
      If e.Error IsNot Nothing Then
        ElabEx(e.Error, "Errore download tool teleassistenza. Verificare che la connessione ad internet sia funzionante e riprovare tra qualche minuto.")
        Exit Try
      End If
      If DownloadDlg IsNot Nothing Then
        DownloadDlg.ProgressEnd()
        DownloadDlg.Status = "Download terminato! Attendere esecuzione..."
        DownloadDlg.Refresh()
      End If
      Application.DoEvents()
      ' Waits one second while pumping messages, then checks that the downloaded file still
      ' exists. If the user declines the prompt, execution continues to RunInternal.
      Threading.Thread.Sleep(1000)
      Application.DoEvents()
      If Not IO.File.Exists(AssistFilename) Then
        If MessageBox.Show(MainFrm, "Il file scaricato è stato cancellato. Potrebbe essere un antivirus in esecuzione che ha rilevato un falso positivo euristico. Vuoi procedere alla pagina web per scaricare manualmente il tool di teleassistenza?", "Tool di teleassistenza cancellato da altro processo. Scaricarlo manualmente?", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) = DialogResult.OK Then
          Process.Start(Custom.ManualAssistURL)
          Exit Try
        End If
      End If
      If RunInternal() Then AssistCorrectlyLaunched = True
    Catch ex As Exception
      ' When a download URL is configured, the error prompt offers AssistURL rather than
      ' ManualAssistURL.
      If If(Custom.AssistURL, "").Length > 0 Then
        AddLog(EventType.Error, "Errore download/esecuzione teleassistenza. Richiesta esecuzione manuale.", ex)
        If MessageBox.Show(MainFrm, String.Format("Si è verificato il seguente errore avviando il tool di teleassistenza: {0}.{1}Vuoi procedere alla pagina web per scaricarlo manualmente?", ex.Message, Environment.NewLine), "Errore avvio teleassistenza. Scaricarla manualmente dal sito web?", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) = DialogResult.OK Then
          Try
            Process.Start(Custom.AssistURL)
          Catch ex2 As Exception
            ElabEx(ex2, My.Resources.Lang.ErrorOpeningWebPage)
          End Try
        End If
      Else
        AddLog(EventType.Error, "Errore download/esecuzione teleassistenza.", ex)
        MessageBox.Show(MainFrm, String.Format("Si è verificato il seguente errore avviando il tool di teleassistenza: {0}. Contattare l'amministratore di sistema se non si hanno i diritti di installazione e riprovare l'operazione. E' anche possibile contattare il fornitore per ottenere il tool manualmente.", ex.Message), "Errore avvio teleassistenza", MessageBoxButtons.OK, MessageBoxIcon.Warning)
      End If
    Finally
      DownloadCompleted = True
    End Try
  End Sub
  Private Delegate Sub WC_DownloadFileCompletedDelegate(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
  ''' <summary>
  ''' Kept as a field so BeginInvoke can re-enter the same handler.
  ''' </summary>
  Private ReadOnly WC_DownloadFileCompletedMarshaller As New WC_DownloadFileCompletedDelegate(AddressOf WC_DownloadFileCompleted)

  Private Sub WC_DownloadProgressChanged(sender As Object, e As Net.DownloadProgressChangedEventArgs) Handles WC.DownloadProgressChanged
    If MainFrm IsNot Nothing AndAlso MainFrm.InvokeRequired Then
      MainFrm.BeginInvoke(WC_DownloadProgressChangedMarshaller, sender, e)
      Exit Sub
    End If
    Try
      If DownloadDlg Is Nothing Then Exit Sub
      ' ProgressMax is updated only when the reported total differs.
      If DownloadDlg.ProgressMax <> e.TotalBytesToReceive Then DownloadDlg.ProgressMax = CInt(e.TotalBytesToReceive)
      DownloadDlg.Progress = CInt(e.BytesReceived)
      ' Bytes are divided by 1024^2 to get MB, so 5,242,880 bytes shows as 5.0.
      DownloadDlg.Status = String.Format("Download in corso... ({0:N1} MB di {1:N1} MB)", e.BytesReceived / 1024 ^ 2, e.TotalBytesToReceive / 1024 ^ 2)
    Catch ex As Exception
      AddLog(EventType.Error, "Errore in WC_DownloadProgressChanged", ex)
    End Try
  End Sub
  Private Delegate Sub WC_DownloadProgressChangedDelegate(ByVal sender As Object, ByVal e As Net.DownloadProgressChangedEventArgs)
  Private ReadOnly WC_DownloadProgressChangedMarshaller As New WC_DownloadProgressChangedDelegate(AddressOf WC_DownloadProgressChanged)

End Module
