Imports ZENMEFEN.ZLib
Imports ZENMEFEN.Log
Imports ZENMEFEN.Data
Imports Microsoft.Win32
Imports System.Text
Imports ZENMEFEN.ZLib.Extensions


Module MainModule

  'Configurazioni generali dell'applicazione
  '*****************************************

  ''' <summary> Informazioni di avvio della procedura </summary>
  Public StartParams As StartParamsInfo


  ''' <summary> Form principale </summary>
  Public MainFrm As ZENMEFEN.PELLERIACom.MainForm


  Public DM As DataMaster
  ''' <summary> Directory che conterrà i dati tecnici utilizzati dal software e database di default </summary>
  Public DataPath As String
  ''' <summary>
  ''' Every read, not only the first, closes and disposes the current DM and builds a new one on the
  ''' resolved path.
  ''' </summary>
  Public Property ConfiguredDBFilename As String
    Get
      ' The registry value is read only while no path has been set; otherwise the cached path is
      ' used.
      If DBFilename Is Nothing Then DBFilename = CType(MyRegKey.GetValue("DBPath", GetDefaultDBFilename), String)
      SetConnectionString(DBFilename)
      If DM IsNot Nothing Then
        DM.CloseAndDispose()
        DM = Nothing
      End If
      If DM Is Nothing Then DM = New DataMaster(ConnectionString, DataMaster.DataProviderEnum.ein_SqliteAdoProvider, 10, True)
      Return DBFilename
    End Get
    Set(ByVal value As String)
      ' Both statements after Else belong to the Else branch. Nothing or the default path removes
      ' the registry value and falls back to the default path. Passing False means a missing value
      ' raises no error.
      If value IsNot Nothing AndAlso value <> GetDefaultDBFilename() Then MyRegKey.SetValue("DBPath", value) Else MyRegKey.DeleteValue("DBPath", False) : value = GetDefaultDBFilename()
      SetConnectionString(value)
      If DM IsNot Nothing Then
        DM.CloseAndDispose()
        DM = Nothing
      End If
      ' The new DM is created before DBFilename is updated, so a failing constructor leaves the
      ' previous path cached.
      DM = New DataMaster(ConnectionString, DataMaster.DataProviderEnum.ein_SqliteAdoProvider, 10, True)
      DBFilename = value
    End Set
  End Property
  Private DBFilename As String


  ''' <summary> Nome del file oppure della cartella contenente gli eventuali aggiornamenti al database in formato SQL </summary>
  Public DBUpgradePath As String


  ''' <summary> File log delle operazioni effettuate sui vari terminali </summary>
  Public OpLog As RotatingLogFile


  ''' <summary> Informazione della configurazione dell'applicazione </summary>
  Public Config As ConfigInfo


  ''' <summary> Informazioni specifiche di PELLERIACom per personalizzazioni </summary>
  Public Custom As CustomInfo


  ''' <summary> Informazioni specifiche degli aggiornamenti a versioni </summary>
  Public Updates As VersionUpdateInfo


  ''' <summary> Chiave di registro dell'utente corrente </summary>
  Public ReadOnly Property MyRegKey As RegistryKey
    Get
      ' The key is opened once and then reused for the life of the process.
      If pMyRegKey Is Nothing Then pMyRegKey = App.CurrentUserRegKey()
      Return pMyRegKey
    End Get
  End Property
  Private pMyRegKey As RegistryKey


  ''' <summary> Primo avvio dell'esecuzione del programma: se True, sono stati effettuati gli inizializzazioni di primo avvio, ossia quelle che
  ''' non vengono effettuate in caso di multi istanza del programma in esecuzione </summary>
  Public FirstExec As Boolean

  ''' <summary> Restituisce True se è richiesto un riavvio del programma (per esempio in seguito ad un aggiornamento del database) </summary>
  Public RestartRequired As Boolean = False

  ''' <summary> Stringa di connessione per caricare il database di PELLERIACom </summary>
  Public ReadOnly Property ConnectionString As String
    Get
      Return pConnectionString
    End Get
  End Property
  Private pConnectionString As String = Nothing

  ''' <summary> Gestisce le operazioni verso i terminali </summary>
  Public PELLERIA As ZTermsDiscoverer


  '''<summary> Dispositivi rilevati in rete </summary>
  Public DiscoveredDevices As DeviceNetworkList


  '''<summary> Indirizzo IP nullo, cioè quello che indica l'estremo opposto oppure che l'indirizzo IP del dispositivo è sconosciuto </summary>
  Public Const TermNullIP As String = "0.0.0.0"


  'Funzioni generali
  '*****************


  ''' <summary> Gestisce le eccezioni all'interno del programma, oppure lancia una <see cref="FriendlyException"/> con una descrizione più comprensibile
  ''' all'utente rispetto al messaggio solitamente visualizzato dall'eccezione </summary>
  Public Sub ElabEx(ByVal Ex As Exception)
    ElabEx(Ex, Nothing)
  End Sub

  ''' <summary> Gestisce le eccezioni all'interno del programma, oppure lancia una <see cref="FriendlyException"/> con una descrizione più comprensibile
  ''' all'utente rispetto al messaggio solitamente visualizzato dall'eccezione </summary>
  ''' <param name="Message">Messaggio opzionale da visualizzare in aggiunta a quello dell'eccezione</param>
  Public Sub ElabEx(ByVal Ex As Exception, ByVal Message As String)
    If MainFrm IsNot Nothing AndAlso MainFrm.InvokeRequired Then
      ' BeginInvoke returns at once, so logging and the dialog happen later on the UI thread, not
      ' before this call returns.
      MainFrm.BeginInvoke(ElabExMarshaller, Ex, Message)
    Else
      AddLog(EventType.Error, Message, Ex)
      ' With AutoClose set, the error is only logged and no dialog is shown.
      If StartParams Is Nothing OrElse Not StartParams.AutoClose Then FriendlyException.Show(Ex, Message)
    End If
  End Sub
  Private Delegate Sub ElabExDelegate(Ex As Exception, Message As String)
  Private ReadOnly ElabExMarshaller As New ElabExDelegate(AddressOf ElabEx)


  ''' <summary> Scrive una riga nel file di log principale </summary>
  Public Sub AddLog(ByVal Type As EventType, ByVal Text As String)
    If MainFrm IsNot Nothing AndAlso MainFrm.InvokeRequired Then
      ' Off the UI thread the write is queued to the UI thread, so all log writes go through a
      ' single thread.
      MainFrm.BeginInvoke(AddLog1Marshaller, {Type, Text})
    Else
      If OpLog IsNot Nothing Then OpLog.Write("[" & Type.ToString.PadRight(7) & "] " & Text)
    End If
  End Sub
  Private Delegate Sub AddLog1Delegate(ByVal Type As EventType, ByVal Text As String)
  Private ReadOnly AddLog1Marshaller As New AddLog1Delegate(AddressOf AddLog)


  ''' <summary> Scrive una riga nel file di log principale relativa ad un terminale </summary>
  Public Sub AddLog(ByVal Type As EventType, ByVal Term As ZENMEFEN.ZLib.ZTerm, ByVal Text As String)
    If MainFrm IsNot Nothing AndAlso MainFrm.InvokeRequired Then
      MainFrm.BeginInvoke(AddLog2Marshaller, Type, Term, Text)
    Else
      Dim Term_Out As New StringBuilder
      If OpLog IsNot Nothing Then
        If Term IsNot Nothing Then
          ' The model is written only once it has been requested.
          If Term.DeviceModelRequested Then Term_Out.Append("MODEL: " & Term.DeviceModel(False))
          Term_Out.Append(" URI: " & Term.URI)
          If Term.Info IsNot Nothing Then Term_Out.Append(" ID: " & Term.Info.ID & " NAME: " & Term.Info.Name)
        Else
          Term_Out.Append("NO TERM")
        End If
        OpLog.Write("[" & Type.ToString.PadRight(7) & "] " & "(" & Term_Out.ToString & ") " & Text)
      End If
    End If
  End Sub
  Private Delegate Sub AddLog2Delegate(ByVal Type As EventType, ByVal Term As ZENMEFEN.ZLib.ZTerm, ByVal Text As String)
  Private ReadOnly AddLog2Marshaller As New AddLog2Delegate(AddressOf AddLog)


  ''' <summary> Scrive una riga nel file di log principale, più il dettaglio di un'eccezione, e imposta temporaneamente il log ad aprire e chiudere immediatamente
  ''' il file per ogni modifica a causa delle necessità di scrivere sul file inseguito ad una potenziale eccezione fatale (cioè il file potrebbe non essere
  ''' in un buono stato dopo un'eccezione inaspettata) </summary>
  Public Sub AddLog(ByVal Type As EventType, ByVal Text As String, Ex As Exception)
    If MainFrm IsNot Nothing AndAlso MainFrm.InvokeRequired Then
      MainFrm.BeginInvoke(AddLog3Marshaller, Type, Text, Ex)
    Else
      If OpLog IsNot Nothing Then
        ' Autoflush is used so that each line reaches the file even if the process dies soon
        ' after.
        OpLog.WriteMode = RotatingLogFile.WriteModeEnum.SecureWrite
        OpLog.Write("------------------------------------------------------------")
        OpLog.Write("[" & Type.ToString.PadRight(7) & "] " & Text & " (segue dettaglio)")
        OpLog.Write(SHA.ExceptionToString(Ex))
        OpLog.Write("------------------------------------------------------------")
        ' The file is closed after the block so the detail is on disk. The next Write reopens it
        ' in the mode restored below.
        OpLog.Close()
        OpLog.WriteMode = RotatingLogFile.WriteModeEnum.Performance
      End If
    End If
  End Sub
  Private Delegate Sub AddLog3Delegate(ByVal Type As EventType, ByVal Text As String, Ex As Exception)
  Private ReadOnly AddLog3Marshaller As New AddLog3Delegate(AddressOf AddLog)


  ''' <summary> Restituisce la descrizione di una batch in base ai suoi parametri </summary>
  Public Function GetBatchDescr(ByVal BatchID As Integer, ByVal BatchDate As Date, ByVal BatchIsAuto As Boolean) As String
    ' For example, ID 12 with BatchIsAuto set gives "(A:12) " plus the short date in the current
    ' culture. Any ID of 0 or below gives "PUSH".
    If BatchID > 0 Then Return "(" & If(BatchIsAuto, "A", "M") & ":" & BatchID & ") " & BatchDate.ToShortDateString Else Return "PUSH"
  End Function


  ''' <summary> Riproduce un suono della lista </summary>
  Public Sub PlaySound(ByVal Sound As SoundEnum)
    ' The file name is taken from the enum member name, e.g. Sounds\<Name>.wav next to the
    ' executable. Play runs in the background and does not wait for the sound to end.
    My.Computer.Audio.Play(IO.Path.Combine(My.Application.Info.DirectoryPath, "Sounds", Sound.ToString & ".wav"))
  End Sub


  ''' <summary> Produce una messagebox come risultato dei terminali selezionati, riportando elenchi di terminali andati bene e in errore </summary>
  ''' <param name="Owner">Finestra da utilizzare come proprietaria della messagebox</param>
  ''' <param name="OKTerms">Terminali ai quali l'operazione principale è andata a buon fine, separati da virgola e spazio</param>
  ''' <param name="ErrTerms">Terminali ai quali l'operazione principale ha restituito errore, separati da virgola e spazio</param>
  ''' <param name="Warnings">Messaggi di warning per alcuni terminali</param>
  ''' <param name="MessageTitle">Titolo della messagebox</param>
  Public Sub MessageboxShowResult(ByVal Owner As Form, ByVal OKTerms As String, ByVal ErrTerms As String, ByVal Warnings As Generic.Dictionary(Of ZENMEFEN.ZLib.ZTerm, String), ByVal MessageTitle As String)
    Dim Message As New StringBuilder
    ' A label is added only to a non-empty list, so an empty list adds no line.
    If OKTerms <> "" Then OKTerms = My.Resources.Lang.CompletedOperation & ": " & OKTerms
    If ErrTerms <> "" Then ErrTerms = My.Resources.Lang.ErrorExecuting & ": " & ErrTerms

    'Costruisce e popola il messaggio con i messaggi di errore
    Message.Append(OKTerms)
    If ErrTerms <> "" Then
      ' A line break goes only between parts, never before the first one.
      If Message.Length > 0 Then Message.Append(ControlChars.NewLine)
      Message.Append(ErrTerms)
    End If

    'Aggiunge i messaggi di warning
    If Warnings IsNot Nothing AndAlso Warnings.Count > 0 Then
      For Each Term In Warnings.Keys
        If Message.Length > 0 Then Message.Append(ControlChars.NewLine)
        Message.Append("Term " & Term.StandardName & ": " & Warnings(Term))
      Next
    End If

    ' ErrTerms must be an empty string rather than Nothing, because its Length is read here. The
    ' Information icon is used only when there are no errors and no warnings.
    MessageBox.Show(Owner, Message.ToString, MessageTitle, MessageBoxButtons.OK, If(ErrTerms.Length = 0 AndAlso (Warnings Is Nothing OrElse Warnings.Count = 0), MessageBoxIcon.Information, MessageBoxIcon.Exclamation))
  End Sub


  ''' <summary> Restituisce il percorso di default del file sql del database in base alle impostazioni del programma </summary>
  Public Function GetDefaultDBFilename() As String
    Return IO.Path.Combine(DataPath, "db.s3db")
  End Function


  ''' <summary> Imposta la stringa di connessione al database di PELLERIACom-Server </summary>
  Private Sub SetConnectionString(ByVal DBFilename As String)
    ' For a UNC path the leading double backslash is doubled, as System.Data.SQLite expects for
    ' network shares. DBFilename must not be Nothing.
    If DBFilename.StartsWith("\\") Then DBFilename = "\\" & DBFilename
    pConnectionString = "Data Source=" & DBFilename & ";Version=3;"
  End Sub


  ''' <summary> Restituisce un elemento casuale ricavato da un array </summary>
  Private Function GetRandomArrayItem(ByVal Array As String()) As String
    ' Trim removes spaces left by the split, so "a, b" gives "b" for the second word.
    Return Array(SHA.GetRandomValue(0, Array.Length - 1)).Trim
  End Function


  ''' <summary> Restituisce una password casuale composita combinando parole scelte casualmente ed eventualmente numeri </summary>
  Private Function GetCompositePassword(ByVal FirstWordsArray As String(), ByVal SecondWordsArray As String(), ByVal Numbers As Integer) As String
    ' Digits are appended only when Numbers is above 0.
    Return GetRandomArrayItem(FirstWordsArray) & GetRandomArrayItem(SecondWordsArray) & If(Numbers > 0, SHA.GetRandomNum(Numbers), "")
  End Function


  ''' <summary> Restituisce una password casuale composita generata da due serie di parole separate da virgola, contenute nelle risorse
  ''' di PELLERIACom per la lingua corrente </summary>
  Public Function RandomPassword() As String
    Dim Result As String
    'Divide gli elenchi di parole nei vari array
    Dim FMWords As String() = My.Resources.Lang.RandomMasculineFirstWords.Split(","c)
    Dim FFWords As String() = My.Resources.Lang.RandomFeminineFirstWords.Split(","c)
    Dim SMWords As String() = My.Resources.Lang.RandomMasculineSecondWords.Split(","c)
    Dim SFWords As String() = My.Resources.Lang.RandomFeminineSecondWords.Split(","c)

    ' Static keeps the flag between calls, so Randomize runs only on the first call in the
    ' process.
    Static pRandomized As Boolean = False

    Dim Buffer As New StringBuilder

    If Not pRandomized Then Randomize() : pRandomized = True

    ' Masculine first words are always paired with masculine second words, and feminine with
    ' feminine.
    If SHA.GetRandomValue(0, 1) = 1 Then
      Result = GetCompositePassword(FMWords, SMWords, 2)
    Else
      Result = GetCompositePassword(FFWords, SFWords, 2)
    End If

    Return Result
  End Function


  ''' <summary> Esegue gli eventuali aggiornamenti al database presenti nelle cartelle </summary>
  Public Function UpgradeDB() As Boolean
    ' With no upgrade folder there is nothing to do, and True is returned.
    If IO.Directory.Exists(DBUpgradePath) Then
      Dim DBU As New DBUpgrade(ConnectionString, DataMaster.DataProviderEnum.ein_SqliteAdoProvider, DBUpgradePath)
      Dim DBVer As Integer = DBU.GetStandardDBVersion(0) 'Legge la versione del database corrente...
      Dim LastUpgradeVer As Integer = DBUpgrade.GetLatestUpgradeVer(DBUpgradePath) 'Legge l'ultima versione fra quelle con le quali è possibile aggiornare il database...
      ' A database at or above the latest upgrade version is left alone and True is returned.
      If DBVer < LastUpgradeVer Then
        'Le istruzioni di aggiornamento superano la versione attuale del database: aggiorna!
        If Not StartParams.ShowUI Then
          'Programma senza interfaccia utente: non può aggiornare il database e quindi non continua
          Throw New ApplicationException("Il database richiede l'aggiornamento ma il programma è stato avviato senza interazione dell'utente")
        Else
          'Con interfaccia utente: chiede all'utente se può aggiornare
          If AboutBox IsNot Nothing Then
            ' Cancelling returns False before any backup or change is made.
            If AboutBox.AsyncMessageBox(My.Resources.Lang.DBUpgradeRequest_Text, My.Resources.Lang.DBUpgradeRequest_Title, MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) <> Windows.Forms.DialogResult.OK Then
              Return False
            End If
          Else
            If MessageBox.Show(My.Resources.Lang.DBUpgradeRequest_Text, My.Resources.Lang.DBUpgradeRequest_Title, MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) <> Windows.Forms.DialogResult.OK Then
              Return False
            End If
          End If
        End If
        AddLog(EventType.Info, "Rilevato aggiornamento database " & LastUpgradeVer & ", versione DB: " & DBVer & ".")
        ' The connection is closed before the file is copied and the upgrade runs.
        DM.CloseConnection()
        'Fa prima un backup del DB
        Dim DBBackup As String = IO.Path.Combine(DataPath, IO.Path.GetFileNameWithoutExtension(ConfiguredDBFilename) & "." & DBVer.ToString)
        ' An existing backup for this version is kept, so the copy taken first at that version
        ' survives repeated attempts.
        If Not IO.File.Exists(DBBackup) Then
          AddLog(EventType.Info, "Backup di sicurezza database nel file " & DBBackup & "...")
          IO.File.Copy(ConfiguredDBFilename, DBBackup)
          AddLog(EventType.Info, "Backup di sicurezza database effettuato")
        Else
          AddLog(EventType.Warning, "Backup di sicurezza database NON effettuato: il file esiste già, non sovrascritto per sicurezza. Nome file: " & DBBackup)
        End If
        AddLog(EventType.Info, "Avvio aggiornamento...")
        Dim Success As Boolean
        If AboutBox IsNot Nothing Then
          Success = AboutBox.AsyncDBUpgradeStart(DBU)
        Else
          Success = DBU.Start(My.Resources.Lang.DBUpgradeDialog_Title, DBUpgrade.TransactionsLevelEnum.tl_GlobalAndGroup, IsolationLevel.Unspecified, Nothing)
        End If
        If Success Then
          AddLog(EventType.Info, "Aggiornamento " & DBVer & " ---> " & LastUpgradeVer & " completato.")
        Else
          AddLog(EventType.Error, String.Format("Aggiornamento " & DBVer & " ---> " & LastUpgradeVer & " fallito. Versione attuale DB: " & DBU.CurrentVersion & "{0}File contenente il comando in errore: {1}{0}Descrizione errore:{0}{2}", ControlChars.NewLine, DBU.UpdateErr_ScriptFilename, DBU.UpdateErr_Exception.ToString))
          Return False
        End If
      End If
    End If
    Return True
  End Function


  '''<summary> Restituisce il codice assistenza </summary>
  Public Function GetAssistCode() As String
    Dim CRC16 As New CRC.CRC16
    ' The day number is Year*372 + Month*31 + Day. Month*31+Day spans 32..403, so every day maps
    ' to a distinct integer. The input stays the same all day.
    Dim sha1 = Crypt.Encrypt(BitConverter.GetBytes(Now.Year * 12 * 31 + Now.Month * 31 + Now.Day), Crypt.EncryptionType.AES256)
    ' The CRC gives 0..65535, padded to five digits, so 42 becomes "00042".
    Return BitConverter.ToUInt16(CRC16.GetBytes(sha1), 0).ToString.PadLeft(5, "0"c)
  End Function

End Module
