' Keeps time-attendance terminals and the local database in step. It can push the clock and
' daylight-saving rules, send users and fingerprints, download punches into a download batch,
' append unexported punches to per-terminal export files, exchange punches and users through files
' on a removable drive or folder, and render monthly time cards. Each terminal is handled as
' connect, check the installation ID, work, then disconnect in a Finally, while a progress dialog
' is kept live through Application.DoEvents so its Cancelled flag can be polled. The punch
' download relies on module-level state: ScaricoTimbrature creates CurrentDownloadBatch and
' TimbDlg, then ReadAttendanceLog raises events whose DataDownloadEnd handler saves the punches
' and updates that batch.
Imports ArpLookup
Imports Microsoft.Reporting.WinForms
Imports ZENMEFEN.ZLib
Imports ZENMEFEN.WinForms.Dialogs
Imports ZENMEFEN.WinForms.ZLib

''' <summary>
''' CurrentDownloadBatch and TimbDlg are module-wide, so only one download (network or USB) can be
''' in progress at a time; a second one started meanwhile would replace the batch and the dialog the
''' event handlers use.
''' </summary>
Module Functions

    ''' <summary>
    ''' Custom-value key read by CheckInstallationID and written by SetInstallationID and
    ''' DeleteInstallationID; all three must use the same key for the terminal's stored ID to be
    ''' found.
    ''' </summary>
    Private Const InstallationIDKey As String = "InstallationID"

    ''' <summary>Contiene le informazioni riguardanti l'ultimo scarico timbrature</summary>
    Private CurrentDownloadBatch As DownloadBatchInfo

    ''' <summary>Form di dialogo utilizzata durante il ricevimento delle timbrature</summary>
    Private TimbDlg As DevicesProgressDialog = Nothing

    ''' <summary>
    ''' For each terminal returned by GetActiveDevices, connects, writes daylight-saving rules at
    ''' most once per calendar year, sets the date/time, logs, and always disconnects. An
    ''' unreachable terminal is logged and marked in the dialog, and the loop goes on. An exception
    ''' inside a connected terminal leaves the loop through the outer Catch, so the terminals after
    ''' it are not synchronized.
    ''' </summary>
    Public Sub SynchronizeAll(ByVal IsAuto As Boolean)
        ' Recupera elenco terminali attivi
        Dim DevicesList As ZTermList = Terms.GetActiveDevices(TriState.False, TriState.True)

        Try
            Using DevicesDlg As New DevicesProgressDialog(DevicesList, My.Resources.Lang.DevicesSynching, True, False)
                ' Two progress steps per terminal: one after the daylight-saving step and one at
                ' the end of the loop body. ProgressValue is reset to 0 for each terminal, so the
                ' bar restarts per device. An unreachable terminal only gets the second step.
                DevicesDlg.ProgressMax = 2

                ' Mostra finestra di avanzamento
                If Not IsAuto Then
                    ' In automatic mode the dialog is still created and updated but never shown,
                    ' and errors are only logged (see the Catch).
                    DevicesDlg.Show(MainFrm)
                End If

                ' Sincronizza data/ora dei terminali
                Dim LastDaylightYear As String
                ' Terminals are processed strictly in list order, one connection at a time.
                For Each Term As ZTerm In DevicesList

                    ' CurrentTerm tells the dialog which row to update; SetTermError below marks
                    ' that row as failed.
                    DevicesDlg.CurrentTerm = Term
                    DevicesDlg.ProgressValue = 0

                    ' Connette terminali
                    If (Term.Connect(0) = 1) Then
                        ' Terminale connesso
                        Try
                            ' Imposta regole cambio ora legale/solare se non ancora fatto
                            DevicesDlg.Status = My.Resources.Lang.SettingDaylightSaving
                            ' Refresh plus DoEvents repaint the dialog before the blocking
                            ' terminal calls that follow.
                            DevicesDlg.Refresh()
                            Application.DoEvents()

                            ' LastDaylightYear is a custom value stored on the terminal itself, so
                            ' the once-a-year rule holds per device, not per PC.
                            LastDaylightYear = Term.CustomValue("LastDaylightYear")
                            ' Rules are rewritten when the stored year is missing, blank, not
                            ' numeric or different from Now.Year. For example, a stored value one
                            ' less than the current year triggers a rewrite, while the current
                            ' year skips it.
                            If LastDaylightYear Is Nothing OrElse LastDaylightYear.Trim() = "" OrElse Not IsNumeric(LastDaylightYear) OrElse CDbl(LastDaylightYear) <> Now.Year Then
                                Term.SetLocalDaylightSavingRules()
                                ' The year is stored only after SetLocalDaylightSavingRules
                                ' returns, so if the rules fail to write, the step is tried again
                                ' on the next run.
                                Term.CustomValue("LastDaylightYear") = CStr(Now.Year)
                            End If

                            DevicesDlg.ProgressIncrease()

                            ' Sincronizza terminale
                            DevicesDlg.Status = My.Resources.Lang.Synching
                            DevicesDlg.Refresh()
                            Application.DoEvents()
                            ' The sync log entry below is written only when SetDateTime returns
                            ' without throwing.
                            Term.SetDateTime()
                            AddLog(EventType.Info, Term, "Terminale sincronizzato")

                        Finally
                            ' Runs whether or not the daylight or date/time calls threw, so the
                            ' connection is released before the exception reaches the outer Catch.
                            Term.Disconnect(False)
                        End Try
                    Else
                        ' Terminale non raggiungibile
                        AddLog(EventType.Warning, Term, "Terminale non raggiungibile durante la sincronizzazione")
                        DevicesDlg.SetTermError(Term)
                    End If

                    ' Incrementa progresso
                    DevicesDlg.ProgressIncrease()
                    DevicesDlg.Refresh()
                    Application.DoEvents()
                Next
            End Using

        Catch ex As Exception
            ' IsAuto decides the error channel: the standard error dialog when interactive, the
            ' log only when automatic.
            If Not IsAuto Then
                ' Mostra messaggio d'errore standard
                ElabEx(ex, My.Resources.Lang.ErrorSynchingDevices)
            Else
                ' Aggiunge messaggio d'errore al log
                AddLog(EventType.Error, "Errore sincronizzazione terminali", ex)
            End If

        End Try
    End Sub

    ''' <summary>Imposta una User sul terminale partendo da un Utente del DB</summary>
    ''' <param name="SourceUser">Utente sorgente (quello presente sul DB)</param>
    ''' <param name="DestUser">UserInfo da impostare (sarà aggiunto all'elenco utenti sul terminale)</param>
    ''' <returns>True se l'utente è stato impostato, False in caso sia impossibile perché il codice è vuoto o troppo lungo</returns>
    Public Function SetUser(ByVal Term As ZTerm, ByVal SourceUser As DBUserInfo, ByVal DestUser As UserInfo) As Boolean
        ' Maximum lengths come from the terminal when one is given. With Term Nothing (the USB
        ' export in USBUploadAnagrafica) the fixed defaults 24 and 9 apply. CardCodeMaxLen is the
        ' limit applied to the name below.
        Dim CardCodeMaxLen As Integer = If(Term Is Nothing, 24, Term.UserNameMaxLength)
        Dim UserCodeMaxLen As Integer = If(Term Is Nothing, 9, Term.UserCodeMaxLength(False))

        ' Imposta i dati dell'utente sorgente nell'utente destinazione
        DestUser.Card = SourceUser.RFID
        ' The code is copied as is; only the name is truncated. An over-long code is reported
        ' through the return value instead of being cut.
        DestUser.Code = SourceUser.Code
        ' Surname comes first and Trim removes the separator when one part is empty: Surname "AB",
        ' Name "" gives "AB", and "AB" with "CD" gives "AB CD".
        DestUser.Name = (SourceUser.Surname & " " & SourceUser.Name).Trim
        ' Truncation example: a 30-character name with a 24-character limit keeps its first 24
        ' characters. InviaUtenti truncates its comparison name the same way, so an unchanged user
        ' compares equal.
        If DestUser.Name.Length > CardCodeMaxLen Then DestUser.Name = DestUser.Name.Substring(0, CardCodeMaxLen)
        ' A Nothing password becomes "", the same form InviaUtenti compares against the device
        ' password.
        DestUser.Password = If(SourceUser.Password, "")
        ' DestUser is filled even when the function then returns False, so callers must not write
        ' it in that case. The result is True only for a code of length 1 to UserCodeMaxLen. With
        ' no terminal, a 10-character code exceeds the default 9 and returns False; an empty code
        ' also returns False.
        DestUser.Privilege = SourceUser.Type

        ' Controlla i dati degli utenti per verificare se possono essere scritti sul terminale o se è meglio ignorarlo
        Return (DestUser.Code.Length <= UserCodeMaxLen AndAlso DestUser.Code.Length > 0)
    End Function

    ''' <summary>
    ''' The three shorter overloads only build the terminal list, either from GetActiveDevices or a
    ''' single terminal, and delegate to the four-argument InviaUtenti.
    ''' </summary>
    Public Sub InviaUtenti(ByVal IsAuto As Boolean, ByVal ClearUsers As Boolean, ByVal SingleUser As DBUserInfo)
        InviaUtenti(IsAuto, ClearUsers, Terms.GetActiveDevices(TriState.False, True), SingleUser)
    End Sub

    Public Sub InviaUtenti(ByVal IsAuto As Boolean, ByVal ClearUsers As Boolean)
        InviaUtenti(IsAuto, ClearUsers, Terms.GetActiveDevices(TriState.False, True))
    End Sub

    ''' <summary>
    ''' A single push terminal passed here ends up with nothing to process, because RemovePushTerms
    ''' empties the list.
    ''' </summary>
    Public Sub InviaUtenti(ByVal IsAuto As Boolean, ByVal ClearUsers As Boolean, ByVal SingleTerm As ZTerm)
        Dim TermsList As New ZTermList
        TermsList.Add(SingleTerm)
        InviaUtenti(IsAuto, ClearUsers, TermsList)
    End Sub

    ''' <summary>
    ''' Removes, in place, every terminal whose Info reports IsPush, so the caller's own list is
    ''' changed. Only the network-pull routines below use it.
    ''' </summary>
    Public Sub RemovePushTerms(ByVal Terms As IList(Of ZTerm))
        Dim CurrTerm As ZTerm
        Dim I As Integer = 0
        While I < Terms.Count
            CurrTerm = Terms.Item(I)
            If CurrTerm.Info().IsPush Then
                Terms.Remove(CurrTerm)
            Else
                I += 1
            End If
        End While
    End Sub

    ''' <summary>
    ''' Builds the installation fingerprint as the SHA-256 hex of the upper-cased database path. For
    ''' a database on a local lettered drive, the disk's hardware ID is prefixed, so copying the
    ''' database to another disk, or moving it to another path, changes the ID.
    ''' </summary>
    Private Function GetInstallationID() As String
        Dim InstID As String
        Dim Hash As System.Security.Cryptography.SHA256 = Nothing

        ' Legge il percorso del DB
        Dim DBPath As String = ConfiguredDBFilename.ToUpper()

        ' Se il DB si trova su un drive USB o fisso, aggiunge anche l'ID del disco
        Try
            ' Only "X:..." paths qualify; UNC paths and short strings skip the disk lookup and
            ' hash the path alone.
            If DBPath.Length > 2 AndAlso DBPath.Substring(1, 1) = ":" Then
                Dim DriveNfo As New IO.DriveInfo(DBPath.Substring(0, 2))
                ' Network-mapped drive letters are hashed without a disk ID.
                If DriveNfo.DriveType <> IO.DriveType.Network Then
                    ' The hashed text becomes "<hex disk ID>:<DB path>".
                    DBPath = Binary.GetHexStr(ZENMEFEN.Device.Identification.GetHardDiskID(DBPath.Substring(0, 2))) & ":" & DBPath
                End If
            End If

            Hash = System.Security.Cryptography.SHA256.Create
            ' ASCII encoding turns any non-ASCII path character into '?', so two paths differing
            ' only in such characters give the same ID.
            InstID = Binary.GetHexStr(Hash.ComputeHash(System.Text.Encoding.ASCII.GetBytes(DBPath.ToUpper())))
        Catch ex As Exception
            ' Any failure, including the disk-ID lookup, surfaces as one ApplicationException with
            ' a localized message and the original as inner exception.
            Throw New ApplicationException(My.Resources.Lang.ErrorGeneratingInstallationID, ex)
        Finally
            ' The hash object is disposed on both success and failure paths.
            If Hash IsNot Nothing Then Hash.Dispose()
        End Try

        Return InstID
    End Function

    ''' <summary>
    ''' Returns True when the check is disabled in Config, when the terminal has no stored ID (it is
    ''' claimed for this PC and logged), or when the stored ID matches. Returns False only on a
    ''' mismatch, leaving the terminal unchanged so the caller can ask the user or abort. Every
    ''' exception is rethrown wrapped.
    ''' </summary>
    Public Function CheckInstallationID(ByVal Term As ZTerm) As Boolean
        Try
            ' Se c'è l'opzione per non controllare l'ID, ritorna true e non fa niente
            If Not Config.CheckAndSetInstallationID Then Return True

            ' Genera l'ID dell'installazione
            Dim CurrID As String = GetInstallationID()

            ' Legge l'ID dal terminale
            Dim TermID As String = Term.CustomValue(InstallationIDKey)
            ' A missing value is treated like an empty one, meaning "never claimed".
            If (TermID Is Nothing) Then TermID = ""

            ' Stored and computed IDs are both hex strings from GetInstallationID, so a plain
            ' comparison is enough when the same PC and database path produced them.
            If TermID.Length > 0 Then
                ' Confronta i codici; se diversi, segnala anomalia
                If String.Compare(CurrID, TermID) <> 0 Then
                    AddLog(EventType.Info, Term, String.Format("Rilevata postazione diversa (PC: {0}, TERM: {1})!", CurrID, TermID))

                    Return False
                Else
                    Return True
                End If
            Else
                ' E' la prima volta che si utilizza il programma su questa postazione, imposta l'ID del computer sul terminale
                Term.CustomValue(InstallationIDKey) = CurrID
                ' Reached on the first use of a terminal, or after DeleteInstallationID cleared
                ' its value.
                AddLog(EventType.Info, Term, String.Format("ID installazione impostato sul terminale (non era presente): {0}", CurrID))

                Return True
            End If
        Catch ex As Exception
            Throw New ApplicationException(My.Resources.Lang.ErrorCheckingInstallationID, ex)
        End Try
    End Function

    ''' <summary>
    ''' Overwrites whatever ID the terminal holds. The download and send routines call it only after
    ''' the user confirms the mismatch dialog.
    ''' </summary>
    Public Sub SetInstallationID(ByVal Term As ZTerm)
        ' Imposta l'ID del computer sul terminale
        Term.CustomValue(InstallationIDKey) = GetInstallationID()
        ' GetInstallationID is computed again here for the log message; it yields the same value
        ' as long as the database path and disk are unchanged.
        AddLog(EventType.Info, Term, String.Format("ID installazione impostato sul terminale: {0}", GetInstallationID()))
    End Sub

    ''' <summary>
    ''' An empty value is what CheckInstallationID treats as "not claimed", so the next check by any
    ''' PC claims this terminal.
    ''' </summary>
    Public Sub DeleteInstallationID(ByVal Term As ZTerm)
        Term.CustomValue(InstallationIDKey) = ""
        AddLog(EventType.Info, Term, "ID installazione cancellato sul terminale")
    End Sub

    ''' <summary>
    ''' Sends users to each non-push terminal in order. Per terminal it connects, checks the
    ''' installation ID, reads the users (and fingerprints when there is a sensor) and disables the
    ''' device. It then either clears all users or deletes those not in the database, writes new or
    ''' changed users, syncs fingerprints, restores the superuser, re-enables and disconnects. A
    ''' failure on one terminal is caught, added to the report, and the next terminal is processed.
    ''' </summary>
    Public Sub InviaUtenti(ByVal IsAuto As Boolean, ByVal ClearUsers As Boolean, ByVal Terms As IList(Of ZTerm), Optional ByVal SingleUser As DBUserInfo = Nothing)
        ' Msg lists, comma-separated, the terminals that reached the end of the per-terminal
        ' block.
        Dim Msg As New System.Text.StringBuilder
        Dim ErrorDevices As New System.Text.StringBuilder
        ' Text report shown at the end and logged; it gets one dashed separator block per
        ' incompatible user or failed terminal.
        Dim ErrorsLog As New System.Text.StringBuilder
        Dim UserInDB As DBUserInfo
        Dim UserCode As String, CodeOnDevice As UserInfo
        Dim DescrUtente As String = ""
        Dim DBUsers As DBUsersList
        ' Declared outside the terminal loop, so a user incompatible with several terminals is
        ' reported only for the first one.
        Dim LogErrorTerms As New Specialized.StringCollection()
        Dim RowNo As Integer

        Try
            ' With SingleUser, only that user is considered, and device users are deleted only if
            ' they carry that user's code.
            DBUsers = If(SingleUser Is Nothing, DB.GetAllUsers(), New DBUsersList From {SingleUser})

            ' Rimuove i terminali push
            RemovePushTerms(Terms)

            ' Mostra Form di avanzamento
            Using DevicesDlg As New DevicesProgressDialog(Terms, My.Resources.Lang.SendingUsers, True, True)
                If Not IsAuto Then
                    DevicesDlg.Show(MainFrm)
                End If

                ' Per ogni dispositivo associato al DB, e attivo,
                For Each CurrTerm As ZTerm In Terms
                    Try
                        ' DB users that GetForTerm returns for this terminal's ID; only these are
                        ' sent, and only device users missing from it are candidates for deletion.
                        Dim UsersInDevice As DBUsersList = DBUsers.GetForTerm(CurrTerm.Info().ID)
                        ' Reset so that an error raised before the user loop is reported
                        ' generically ("users") instead of naming the previous terminal's last
                        ' user.
                        DescrUtente = Nothing

                        ' Prova a connettere il terminale se non lo è già
                        ' ===============================================
                        DevicesDlg.CurrentTerm = CurrTerm
                        DevicesDlg.Status = String.Format(My.Resources.Lang.ConnectingToFormat, CurrTerm.StandardName)
                        DevicesDlg.ProgressValue = 0
                        Dim ConnectionResult As ConnectResult = CurrTerm.Connect(0)
                        ' Any result other than 1 aborts this terminal. The Catch reports a
                        ' ZTermConnectException without the extra ElabEx dialog.
                        If ConnectionResult <> 1 Then Throw New ZTermConnectException(CurrTerm, ConnectionResult)


                        Dim FpSensorAvailable As Boolean = CurrTerm.FingerprintSensorAvailable 'True se il terminale ha il sensore di impronte digitali

                        ' Imposta l'ID del computer sul terminale se l'opzione è abilitata
                        If Not CheckInstallationID(CurrTerm) Then
                            If Not IsAuto Then
                                ' The default button is Cancel (Button2). Only an explicit OK
                                ' re-claims the terminal; Cancel or automatic mode aborts this
                                ' terminal through the Catch.
                                If MessageBox.Show(DevicesDlg, String.Format(My.Resources.Lang.DifferentInstallationID_Users_Text, CurrTerm.StandardName), My.Resources.Lang.DifferentInstallationID_Users_Title, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
                                    SetInstallationID(CurrTerm)
                                Else
                                    Throw New ApplicationException(My.Resources.Lang.DeviceUsedOnDifferentInstallation)
                                End If
                            Else
                                Throw New ApplicationException(My.Resources.Lang.DeviceUsedOnDifferentInstallation)
                            End If
                        End If

                        ' Codice, password, nome per l'accesso all'utente superuser
                        ' ---------------------------------------------------------
                        Dim SuperUserCode, SuperUserPassword, SuperUserName As String
                        ' The manufacturer prefix, compared case-insensitively, selects which
                        ' fixed superuser code/password/name triple is protected from deletion and
                        ' restored at the end.
                        If CurrTerm.Manufacturer(False).StartsWith("S. & A.", StringComparison.CurrentCultureIgnoreCase) Then
                            ' Terminale Solari
                            SuperUserCode = "262899"
                            SuperUserPassword = "72"
                            SuperUserName = "Admin"
                        Else
                            ' PresenzaWin
                            SuperUserCode = "677789"
                            SuperUserPassword = "79"
                            SuperUserName = "PW Admin"
                        End If

                        ' Legge la lista degli utenti del Dispositivo
                        ' -------------------------------------------
                        DevicesDlg.Status = My.Resources.Lang.ReadingUsers
                        ' ReadUsers fills CurrTerm.Users, which the deletion check and ItemByCode
                        ' lookups below rely on.
                        CurrTerm.ReadUsers()
                        ' The progress maximum is N + 2 for N database users, plus 1 when
                        ' clearing, or N more otherwise, plus 1 + N with a fingerprint sensor. The
                        ' check loop later adds one step per device user. For example N = 10, no
                        ' clearing and a sensor give 12 + 10 + 11 = 33 plus the device user count.
                        DevicesDlg.ProgressMax = UsersInDevice.Count + 2 'Per l'utente superuser
                        If ClearUsers Then
                            DevicesDlg.ProgressMax += 1
                        Else
                            DevicesDlg.ProgressMax += UsersInDevice.Count
                        End If
                        If FpSensorAvailable Then DevicesDlg.ProgressMax += 1 + UsersInDevice.Count

                        DevicesDlg.ProgressIncrease()

                        ' Legge IMPRONTE DIGITALI
                        ' -----------------------
                        If FpSensorAvailable Then
                            DevicesDlg.Status = My.Resources.Lang.ReadingFingerprints
                            ' Fingerprints are read once up front; GetFingerprints on each device
                            ' user later works on what was read here.
                            CurrTerm.ReadFingerprints()
                            DevicesDlg.ProgressIncrease()
                        End If

                        ' Disabilita il dispositivo
                        CurrTerm.DisableDevice(0)

                        ' Imposta la lunghezza massima del nome ed eventualmente cancella tutti gli utenti del dispositivo
                        Dim UserNameMaxLen As Integer = CurrTerm.UserNameMaxLength
                        ' The device is disabled from here on. The Finally re-enables it only if
                        ' the connection is still open.
                        If ClearUsers Then
                            ' Cancella tutti gli utenti dal terminale
                            DevicesDlg.Status = My.Resources.Lang.DeletingUsers
                            ' After a full clear, every active database user is missing on the
                            ' device, so the send loop below writes all of them again.
                            CurrTerm.ClearData(ClearDataEnum.UsersOnly)
                            DevicesDlg.ProgressIncrease()
                        Else
                            ' Non viene richiesto di cancellare tutti gli utenti del terminale; verifica singolarmente su ogni utente se mantenerlo
                            DevicesDlg.ProgressMax += CurrTerm.Users.Count
                            DevicesDlg.Status = My.Resources.Lang.DeviceUsersChecking
                            Dim I As Integer = 0
                            ' The index advances only when the user is kept or its deletion
                            ' failed. After a successful deletion the same index is read again,
                            ' following the pattern of RemovePushTerms.
                            While I < CurrTerm.Users.Count
                                CodeOnDevice = CurrTerm.Users.Item(I)

                                ' DoEvents every 10 users keeps the dialog responsive and lets a
                                ' click on Cancel register.
                                If I Mod 10 = 0 Then Application.DoEvents()
                                ' ExitWhile lies after the terminal loop, so cancelling here skips
                                ' the send, fingerprint and superuser steps for this terminal and
                                ' all the others. The Finally still re-enables and disconnects
                                ' this terminal.
                                If DevicesDlg.Cancelled Then GoTo ExitWhile

                                ' The check that follows deletes a device user only if all three
                                ' hold: it is not the superuser, its code is not among this
                                ' terminal's database users, and either all users are being sent
                                ' or the code is the single user's. The superuser code is cut to
                                ' its first five characters when UserCodeMaxLength(True) is 5 or
                                ' less.
                                DevicesDlg.Status = String.Format(My.Resources.Lang.CheckingUserFormat, If(CodeOnDevice.Name, ""))

                                ' Proteggi l'utente superuser dalla cancellazione e mantiene gli utenti presenti nel database
                                ' ------------------------------------------------------------------------------------------
                                If CodeOnDevice.Code <> If(CurrTerm.UserCodeMaxLength(True) > 5, SuperUserCode, SuperUserCode.Substring(0, 5)) AndAlso
                                   Not UsersInDevice.ContainsCode(CodeOnDevice.Code, Nothing) AndAlso (SingleUser Is Nothing OrElse CodeOnDevice.Code = SingleUser.Code) Then

                                    ' Cancellazione dell'utente dal dispositivo
                                    If Not CurrTerm.DeleteUserByCode(CodeOnDevice.Code) Then
                                        ' A failed deletion only warns, and only interactively;
                                        ' the user stays on the device and the check moves on.
                                        If Not IsAuto Then MessageBox.Show(String.Format(My.Resources.Lang.ErrorDeletingUserFromDevice_TextFormat, CodeOnDevice.Code, CodeOnDevice.Name), My.Resources.Lang.ErrorDeletingUserFromDevice_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                        ' Utente non cancellato: passa al successivo
                                        I += 1
                                    End If
                                Else
                                    I += 1
                                End If
                                DevicesDlg.ProgressIncrease()
                            End While
                        End If

                        ' Invia/modifica gli utenti del database nel dispositivo
                        ' ======================================================
                        RowNo = 0
                        ' Users with an empty code are skipped but still advance progress.
                        ' Inactive users are never added, and if present on the device they are
                        ' deleted.
                        For Each UserInDB In UsersInDevice
                            ' DescrUtente is both the key in LogErrorTerms and, after truncation,
                            ' the name compared with the device's name.
                            DescrUtente = (UserInDB.Surname & " " & UserInDB.Name).Trim()

                            If RowNo Mod 10 = 0 Then Application.DoEvents()
                            ' ExitFor is just after this loop. The fingerprint loop then sees
                            ' Cancelled and jumps to ExitFor2, so the superuser is still restored
                            ' before Exit For ends the terminal loop.
                            If DevicesDlg.Cancelled Then GoTo ExitFor

                            DevicesDlg.Status = String.Format(My.Resources.Lang.SendingUserFormat, UserInDB.Name, UserInDB.Surname)
                            UserCode = UserInDB.Code

                            If UserCode <> "" Then

                                ' Verifica se l'utente esiste già sul dispositivo
                                CodeOnDevice = CurrTerm.Users.ItemByCode(UserCode)
                                If CodeOnDevice Is Nothing Then

                                    ' Non esiste; se non disabilitato nel DB, lo aggiunge
                                    If UserInDB.Active Then

                                        ' Prova ad aggiungerlo
                                        CodeOnDevice = New UserInfo()
                                        ' SetUser rejects empty or too-long codes. A rejected new
                                        ' user is not written, only reported once.
                                        If SetUser(CurrTerm, UserInDB, CodeOnDevice) Then
                                            ' Utente compatibile con il terminale, lo aggiunge
                                            CurrTerm.WriteUser(CodeOnDevice)
                                        Else
                                            ' Segnala un errore se non già fatto
                                            If Not LogErrorTerms.Contains(DescrUtente) Then
                                                LogErrorTerms.Add(DescrUtente)
                                                ' The format's first argument is the line break
                                                ' after the dashed separator; the user description
                                                ' and terminal name fill the localized text.
                                                ErrorsLog.Append(String.Format("------------------------------------{0}" & My.Resources.Lang.UserNotSentToDeviceFormat, vbNewLine, DescrUtente, CurrTerm.StandardName))
                                            End If
                                        End If
                                    End If
                                Else

                                    ' Lo cancella se disabilitato nel DB
                                    If UserInDB.Active = False Then
                                        CurrTerm.DeleteUserByCode(UserCode)
                                    Else
                                        ' Altrimenti controlla che i dati siano uguali per poterlo aggiornare
                                        If DescrUtente.Length > UserNameMaxLen Then DescrUtente = DescrUtente.Substring(0, UserNameMaxLen)

                                        ' Carica la lista delle impronte salvate sul terminale
                                        Dim FingerprintsInDevice As FingerprintsList = Nothing
                                        ' Without a sensor FingerprintsInDevice stays Nothing and
                                        ' fingerprints are left out of the comparison below.
                                        If FpSensorAvailable Then FingerprintsInDevice = CodeOnDevice.GetFingerprints()

                                        ' Campi rilevanti: anagrafico, codice tessera, pwd, priv, impronte
                                        If CodeOnDevice.Card <> UserInDB.RFID OrElse CodeOnDevice.Code <> UserInDB.Code OrElse
                                           CodeOnDevice.Name <> DescrUtente OrElse CodeOnDevice.Password <> (If(UserInDB.Password, "")) _
                                           OrElse CodeOnDevice.Privilege <> UserInDB.Type OrElse
                                           (FingerprintsInDevice IsNot Nothing AndAlso UserInDB.Fingerprints <> FingerprintsInDevice) Then

                                            ' Utente nel DB diverso da quello del terminale. Lo aggiorno scrivendolo di nuovo
                                            If SetUser(CurrTerm, UserInDB, CodeOnDevice) Then
                                                ' Utente compatibile con il terminale, lo aggiorna
                                                CurrTerm.WriteUser(CodeOnDevice)
                                            Else
                                                ' Utente non compatibile, lo cancella e segnala un messaggio d'errore
                                                If Not LogErrorTerms.Contains(DescrUtente) Then
                                                    ' An existing user that no longer fits the terminal
                                                    ' is reported once and then deleted by its device
                                                    ' index.
                                                    LogErrorTerms.Add(DescrUtente)
                                                    ErrorsLog.Append(String.Format("------------------------------------{0}" & My.Resources.Lang.UserNotSentToDeviceFormat, vbNewLine, DescrUtente, CurrTerm.StandardName))
                                                End If

                                                ' Cancella l'utente non valido
                                                CurrTerm.DeleteUserByIndex(CodeOnDevice.Index)
                                            End If

                                        End If
                                    End If
                                End If
                            End If

                            ' Progress advances for every database user, including skipped,
                            ' inactive and unchanged ones.
                            DevicesDlg.ProgressIncrease()
                            RowNo += 1
                        Next
ExitFor:
                        ' Runs after the send loop so that newly written users exist and
                        ' ItemByCode can give their device index for the fingerprint writes.
                        If FpSensorAvailable Then

                            ' Invia/modifica le IMPRONTE utente DEL DATABASE nel dispositivo
                            ' ==============================================================
                            For Each UserInDB In UsersInDevice
                                ' Unlike the send loop, this description is not trimmed before the
                                ' length limit is applied.
                                DescrUtente = UserInDB.Surname & " " & UserInDB.Name

                                If RowNo Mod 10 = 0 Then Application.DoEvents()
                                If DevicesDlg.Cancelled Then GoTo ExitFor2

                                UserCode = UserInDB.Code
                                If UserCode <> "" Then

                                    ' Verifica se l'utente esiste già sul dispositivo
                                    ' -----------------------------------------------
                                    CodeOnDevice = CurrTerm.Users.ItemByCode(UserCode)
                                    If CodeOnDevice IsNot Nothing Then

                                        ' E' presente, se ci sono impronte le cancella e scrive le nuove
                                        ' --------------------------------------------------------------
                                        If DescrUtente.Length > UserNameMaxLen Then DescrUtente = DescrUtente.Substring(0, UserNameMaxLen)

                                        ' Carica la lista attuale delle impronte salvate sul terminale
                                        Dim FingerprintsInDevice As FingerprintsList = CodeOnDevice.GetFingerprints()

                                        ' With no fingerprints in the database, all those on the
                                        ' device for this user are deleted. The status only
                                        ' distinguishes whether there were any.
                                        If UserInDB.Fingerprints.Count = 0 Then

                                            ' Non ci sono impronte nel DB per l'utente; se ci sono sul terminale le cancella
                                            If FingerprintsInDevice.Count > 0 Then
                                                DevicesDlg.Status = String.Format(My.Resources.Lang.DeletingUserFingerprintsFormat, UserInDB.Name, UserInDB.Surname)
                                            Else
                                                DevicesDlg.Status = String.Format(My.Resources.Lang.CheckingUserFormat, UserInDB.FullName)
                                            End If

                                            For Each OldFp As FingerprintInfo In FingerprintsInDevice
                                                CurrTerm.DeleteFingerprint(OldFp.UserIndex, OldFp.FingerprintIndex)
                                            Next
                                        Else

                                            'Verifica quelle del DB con quelle sul terminale
                                            If UserInDB.Fingerprints <> FingerprintsInDevice Then

                                                'Aggiorna le impronte
                                                DevicesDlg.Status = String.Format(My.Resources.Lang.SendingUSerFingerprintsFormat, UserInDB.FullName)

                                                'Cancella le impronte presenti sul terminale
                                                For Each OldFp As FingerprintInfo In FingerprintsInDevice
                                                    ' When the lists differ they are replaced as a
                                                    ' whole: all device fingerprints are deleted, then
                                                    ' every database fingerprint is written. Equal lists
                                                    ' cause no writes.
                                                    CurrTerm.DeleteFingerprint(OldFp.UserIndex, OldFp.FingerprintIndex)
                                                Next

                                                'Aggiunge le impronte digitali del DB sull'indice dell'utente corretto
                                                For Each Fp As DBFingerprintInfo In UserInDB.Fingerprints
                                                    ' Fingerprints are addressed by the device user's
                                                    ' Index, not by code, so this relies on the user
                                                    ' read from CurrTerm.Users after the send loop.
                                                    CurrTerm.WriteFingerprint(CodeOnDevice.Index, Fp.FingerIndex, Fp.Fingerprint, CType(-1, FingerprintAlgorithmEnum))
                                                Next

                                            Else
                                                DevicesDlg.Status = String.Format(My.Resources.Lang.CheckingUserFormat, UserInDB.FullName)
                                            End If
                                        End If
                                    End If
                                End If

                                DevicesDlg.ProgressIncrease()
                            Next

                        End If

' Reached normally, or from a cancel inside the send or fingerprint loop. It is not reached from a
' cancel in the deletion check.
ExitFor2:
                        ' Reinserisce l'utente di superuser sul terminale
                        ' -----------------------------------------------
                        CodeOnDevice = CurrTerm.Users.ItemByCode(If(CurrTerm.UserCodeMaxLength(True) > 5, SuperUserCode, SuperUserCode.Substring(0, 5)))
                        ' A missing superuser is recreated with the fixed code, which is cut to
                        ' five characters on terminals limited to 5, with the fixed password and
                        ' name and Superuser privilege.
                        If CodeOnDevice Is Nothing Then
                            ' Se non è presente lo reinserisce!
                            CodeOnDevice = New UserInfo() With {.Code = If(CurrTerm.UserCodeMaxLength(True) > 5, SuperUserCode, SuperUserCode.Substring(0, 5)), .Password = SuperUserPassword, .Name = SuperUserName, .Privilege = UserPrivileges.Superuser}
                            CurrTerm.WriteUser(CodeOnDevice)
                        Else
                            ' Verifica che la password dell'utente superuser sia corretta
                            If CodeOnDevice.Password <> SuperUserPassword OrElse CodeOnDevice.Name <> SuperUserName OrElse CodeOnDevice.Privilege <> UserPrivileges.Superuser Then
                                ' An existing superuser is rewritten only when its password, name
                                ' or privilege differ, so an unchanged one causes no device write.
                                CodeOnDevice.Password = SuperUserPassword
                                CodeOnDevice.Name = SuperUserName
                                CodeOnDevice.Privilege = UserPrivileges.Superuser
                                CurrTerm.WriteUser(CodeOnDevice)
                            End If
                        End If
                        DevicesDlg.ProgressIncrease()

                        ' Aggiorna le impronte digitali del terminale
                        ' -------------------------------------------
                        If FpSensorAvailable Then
                            ' RefreshData runs only on terminals with a fingerprint sensor, after
                            ' all user and fingerprint writes.
                            CurrTerm.RefreshData()
                        End If

                        ' Interrompe se l'operazione è stata annullata
                        If DevicesDlg.Cancelled Then Exit For

                        ' Only terminals that got this far are listed. A cancelled terminal leaves
                        ' through Exit For just before this point.
                        If Msg.Length > 0 Then Msg.Append(", ")
                        Msg.Append(CurrTerm.StandardName)
                    Catch ex As Exception

                        ' The terminal is marked failed and named in ErrorDevices; the loop
                        ' continues with the next terminal.
                        DevicesDlg.SetTermError(CurrTerm)

                        If ErrorDevices.Length > 0 Then ErrorDevices.Append(", ")
                        ErrorDevices.Append(CurrTerm.StandardName)
                        ErrorsLog.Append(
                            String.Format("------------------------------------{0}" & My.Resources.Lang.ErrorUsersSendFormat,
                                          vbNewLine,
                                          If(DescrUtente Is Nothing, My.Resources.Lang.Users.ToLower(), My.Resources.Lang.User.ToLower() & " " & DescrUtente),
                                          CurrTerm.StandardName, SHA.ExceptionToString(ex)))

                        ' Log dell'eccezione standard
                        If ex.GetType IsNot GetType(ZTermConnectException) Then
                            ' Reached for every exception whose exact type is not
                            ' ZTermConnectException. Connection failures appear only in the final
                            ' report, while other errors also get the standard error dialog.
                            ElabEx(ex, String.Format(My.Resources.Lang.ErrorUsersSendElabExFormat, CurrTerm.StandardName, If(DescrUtente, "")))
                        End If
                    Finally
                        DevicesDlg.ProgressEnd()
                        ' EnableDevice undoes DisableDevice only while the connection is still
                        ' open; Disconnect runs in every case.
                        If CurrTerm.Connected Then
                            CurrTerm.EnableDevice()
                        End If
                        CurrTerm.Disconnect(False)
                    End Try
                Next
ExitWhile:
            End Using

            ' The level is Info when there were no errors and Warning otherwise. The second entry
            ' writes the report text, even when it is empty.
            AddLog(If(ErrorsLog.Length = 0, EventType.Info, EventType.Warning), $"Invio utenti ai terminali completato. {If(ErrorsLog.Length = 0, "Nessun errore di invio.", "Seguono gli errori di invio:")}")
            AddLog(EventType.Warning, ErrorsLog.ToString())
            If Not IsAuto Then
                'Mostra messaggio, eventuale report degli errori
                If ErrorsLog.Length = 0 Then
                    MessageBox.Show(My.Resources.Lang.UsersSentOKMessage_Text, My.Resources.Lang.CompletedOperation, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    ' Yes (the default) opens the full report in a TextDialog.
                    If MessageBox.Show(My.Resources.Lang.UsersSentKOMessage_Text, My.Resources.Lang.OperationFailed, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                        Using Dlg As New TextDialog(ErrorsLog.ToString(), My.Resources.Lang.UsersSentReport_Title, False)
                            Dlg.ShowDialog()
                        End Using
                    End If

                End If
            End If

        Catch ex As Exception
            If Not IsAuto Then
                ElabEx(ex, My.Resources.Lang.ErrorSendingUsers)
            Else
                AddLog(EventType.Error, "Errore invio utenti", ex)
            End If

        Finally
            ' The database connection is closed whatever the outcome, after the dialog has been
            ' disposed by the Using.
            DM.CloseConnection()
        End Try
    End Sub

    ''' <summary>
    ''' Joins the items of any list with ", ", converting each through StringBuilder.Append(Object).
    ''' An empty list gives "".
    ''' </summary>
    Private Function GetStringsList(ByVal Collection As IList)
        Dim Lst As New System.Text.StringBuilder

        For Each Item In Collection
            If Lst.Length > 0 Then Lst.Append(", ")
            Lst.Append(Item)
        Next

        Return Lst.ToString
    End Function

    ''' <summary>
    ''' Convenience overload that uses GetActiveDevices as the terminal list.
    ''' </summary>
    Public Sub ScaricoTimbrature(ByVal ShowUI As Boolean, ByVal IsAuto As Boolean, ByVal ExportAtEnd As TriState, ByVal BatchDescription As String)
        ScaricoTimbrature(ShowUI, IsAuto, ExportAtEnd, Terms.GetActiveDevices(TriState.False, True), BatchDescription)
    End Sub

    ''' <summary>
    ''' Downloads attendance logs from each non-push terminal into a single new download batch.
    ''' ReadAttendanceLog raises DataDownloadStart/Progress/End, and those handlers update TimbDlg
    ''' and save the punches under CurrentDownloadBatch. After the loop the batch totals are stored,
    ''' problems are shown, and export files are optionally written.
    ''' </summary>
    Public Sub ScaricoTimbrature(ByVal ShowUI As Boolean, ByVal IsAuto As Boolean, ByVal ExportAtEnd As TriState, ByVal Terms As ZTermList, ByVal BatchDescription As String)
        Dim Msg As New System.Text.StringBuilder
        Dim ConRes As ConnectResult
        ' Collects one message per terminal that returned malformed records; these messages are
        ' shown together in the final result dialog.
        Dim WrongRecordsList As New Dictionary(Of ZTerm, String)

        ' The whole run shares one batch, created before any terminal is contacted, so a run in
        ' which every terminal fails still leaves a batch row, updated after the loop.
        Try
            ' Elimina tutti i terminali push
            ' ------------------------------
            RemovePushTerms(Terms)

            ' Mostra lista con avanzamento sui dispositivi
            ' ============================================
            If ShowUI Then
                ' TimbDlg is the module field the event handlers check; when ShowUI is False it
                ' stays Nothing and the handlers skip all dialog updates.
                TimbDlg = New DevicesProgressDialog(Terms, My.Resources.Lang.ReceivingPunches, True, True)
                TimbDlg.Show(MainFrm)
                Application.DoEvents()
            End If

            ' Inizio timbrature da dispositivi DB
            ' ===================================

            ' Crea il Batch
            ' -------------
            CurrentDownloadBatch = New DownloadBatchInfo() With {.ID = DB.InsertDownloadBatch(IsAuto, BatchDescription, Nothing)}

            ' Inizio controllo e scarico record per ciascun terminale
            ' =======================================================
            For Each CurrTerm As ZTerm In Terms

                Try
                    AddLog(EventType.Info, CurrTerm, "Avvio download timbrature terminale...")

                    ' Connette al terminale
                    If ShowUI Then
                        TimbDlg.CurrentTerm = CurrTerm
                        TimbDlg.Status = String.Format(My.Resources.Lang.ConnectingToFormat, CurrTerm.StandardName)
                        TimbDlg.ProgressValue = 0
                    End If

                    ' A result of 1 is a successful connection, as in the other routines of this
                    ' module.
                    ConRes = CurrTerm.Connect(0)

                    If ConRes = 1 Then '######################## CONNESSIONE AL TERMINALE E INIZIO LETTURA E VALIDAZIONE DATI ########################

                        ' Controlla l'indirizzo MAC del terminale
                        If CurrTerm.Info().MACAddress Is Nothing AndAlso Config.EnableDHCP AndAlso Arp.IsSupported Then
                            If ShowUI Then TimbDlg.Status = My.Resources.Lang.MacAddressRetrieval
                            ' The MAC address is fetched only when unknown, with DHCP enabled in
                            ' the configuration and ARP lookups supported.
                            CurrTerm.TryToGetAndSaveMacAddress(True, False)
                        End If

                        ' Imposta l'ID del computer sul terminale se l'opzione è abilitata
                        If Not CheckInstallationID(CurrTerm) Then
                            If ShowUI Then
                                ' As when sending users: Cancel is the default, and only OK
                                ' re-claims a terminal registered to another installation;
                                ' otherwise the terminal fails through the Catch.
                                If MessageBox.Show(TimbDlg, String.Format(My.Resources.Lang.DifferentInstallationID_Timbs_Text, CurrTerm.StandardName), My.Resources.Lang.DifferentInstallationID_Timbs_Title, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
                                    SetInstallationID(CurrTerm)
                                Else
                                    Throw New ApplicationException(My.Resources.Lang.DeviceUsedOnDifferentInstallation)
                                End If
                            Else
                                Throw New ApplicationException(My.Resources.Lang.DeviceUsedOnDifferentInstallation)
                            End If
                        End If

                        ' Leggi i record inviati dal terminale
                        AddHandler CurrTerm.DataDownloadStart, AddressOf Term_DataDownloadStart
                        ' Handlers are attached for this terminal only and detached in the
                        ' Finally, so repeated runs never stack duplicate subscriptions.
                        AddHandler CurrTerm.DataDownloadProgress, AddressOf Term_DataDownloadProgress
                        AddHandler CurrTerm.DataDownloadEnd, AddressOf Term_DataDownloadEnd
                        CurrTerm.SynchroForm = MainFrm


                        ' Sincronizza data/ora del terminale se richiesto
                        ' -----------------------------------------------
                        If Config.AutoSync Then

                            'Aggiorna data/ora terminale
                            CurrTerm.SetDateTime()

                            ' Imposta opzione timezone ora legale se non ancora fatto
                            Dim LastDaylightYear As String
                            LastDaylightYear = CurrTerm.CustomValue("LastDaylightYear")
                            ' Same once-per-year daylight rule as SynchronizeAll, applied here
                            ' only when Config.AutoSync is set, after the date/time has been
                            ' written.
                            If LastDaylightYear Is Nothing OrElse LastDaylightYear.Trim() = "" OrElse Not IsNumeric(LastDaylightYear) OrElse CDbl(LastDaylightYear) <> Now.Year Then
                                CurrTerm.SetLocalDaylightSavingRules()
                                CurrTerm.CustomValue("LastDaylightYear") = CStr(Now.Year)
                            End If

                        End If

                        ' Legge tutti i record e li salva nel DB nella tabella Timbs
                        ' ----------------------------------------------------------
                        CurrTerm.WrongAttendanceRecords.Clear()
                        ' ReadAttendanceLog raises the download events; Term_DataDownloadEnd
                        ' stores the punches and records this terminal's success or failure in
                        ' CurrentDownloadBatch. WrongAttendanceRecords was cleared just before, so
                        ' only this read's malformed records are counted.
                        CurrTerm.ReadAttendanceLog(True)
                        If CurrTerm.WrongAttendanceRecords.Count > 0 Then
                            ' Malformed records are appended to errtimbs.txt, listed in the result
                            ' message with their count, and also logged one by one.
                            WriteWrongAttendanceRecords(CurrTerm.WrongAttendanceRecords)
                            ' The singular or plural resource is chosen by count: one record uses
                            ' the singular text.
                            WrongRecordsList.Add(CurrTerm, String.Format(If(CurrTerm.WrongAttendanceRecords.Count = 1, My.Resources.Lang.ReceivedWrongAttendaceRecord, My.Resources.Lang.ReceivedWrongAttendanceRecords), CurrTerm.WrongAttendanceRecords.Count, "errtimbs.txt"))
                            AddLog(EventType.Warning, $"Ricevute {CurrTerm.WrongAttendanceRecords.Count} timbrature malformate. Scritte nel file errtimbs.txt ma riportate anche di seguito.")
                            For Each WrongRecord As ZTermWrongAttendanceRecord In CurrTerm.WrongAttendanceRecords
                                AddLog(EventType.Warning, WrongRecord.ToString())
                            Next
                            ' Cleared after reporting so the records are not reported again on the
                            ' next read of this terminal.
                            CurrTerm.WrongAttendanceRecords.Clear()
                        End If

                        ' Cancelling ends the terminal loop. The Finally still detaches and
                        ' disconnects this terminal, and the batch is still saved after the loop.
                        If ShowUI AndAlso TimbDlg.Cancelled Then Exit For

                    Else
                        ' Impossibile connettersi al dispositivo
                        AddLog(EventType.Warning, CurrTerm, $"Errore connessione terminale: {ConRes.ToString()}")

                        ' A failed connection counts as a failed device in the batch even though
                        ' nothing was read.
                        CurrentDownloadBatch.OnDeviceFailed(CurrTerm)
                        If ShowUI Then TimbDlg.SetTermError(CurrTerm)
                    End If

                Catch ex As Exception
                    If ShowUI Then TimbDlg.SetTermError(CurrTerm)
                    CurrentDownloadBatch.OnDeviceFailed(CurrTerm)
                    AddLog(EventType.Error, $"Errore scarico timbrature di {CurrTerm.StandardName}", ex)

                    ' The exception dialog is shown only when the UI is on, the configuration asks
                    ' for it, and the program was not started to close by itself.
                    If ShowUI AndAlso Config.ShowDownloadExceptions AndAlso Not StartParams.AutoClose Then FriendlyException.Show(ex, String.Format(My.Resources.Lang.ErrorDownloadingPunchesFromFormat, CurrTerm.StandardName))

                Finally
                    ' RemoveHandler also runs when the connection failed and the handlers were
                    ' never added; removing an absent handler has no effect.
                    RemoveHandler CurrTerm.DataDownloadStart, AddressOf Term_DataDownloadStart
                    RemoveHandler CurrTerm.DataDownloadProgress, AddressOf Term_DataDownloadProgress
                    RemoveHandler CurrTerm.DataDownloadEnd, AddressOf Term_DataDownloadEnd
                    CurrTerm.Disconnect(False)
                End Try

            Next

            ' Aggiorna il Batch aggiornando i campi opportuni
            ' -----------------------------------------------
            DB.UpdateDownloadBatch(CurrentDownloadBatch, Nothing)
            ' OKDevices and KODevices were filled by OnDeviceDownloaded and OnDeviceFailed during
            ' the loop and in the DataDownloadEnd handler.
            If CurrentDownloadBatch.OKDeviceCount > 0 Then AddLog(EventType.Info, $"Timbrature correttamente ricevute da: {CurrentDownloadBatch.OKDevices.ToString()}")
            If CurrentDownloadBatch.KODeviceCount > 0 Then AddLog(EventType.Info, $"Errore ricezione timbrature da: {CurrentDownloadBatch.KODevices.ToString()}")

            ' Fine timbrature dispositivi db... Mostra messaggio con eventuali errori su dispositivi/file
            ' ============================================================================================
            If ShowUI Then
                ' The summary dialog appears only when some terminal failed or sent malformed
                ' records; a clean run shows nothing.
                If CurrentDownloadBatch.KODeviceCount > 0 OrElse WrongRecordsList.Count > 0 Then
                    If Not StartParams.AutoClose Then MessageboxShowResult(TimbDlg, CurrentDownloadBatch.OKDevices.ToString(), CurrentDownloadBatch.KODevices.ToString(), WrongRecordsList, My.Resources.Lang.PunchesReceive)
                End If
            End If

        Catch ex As Exception
            If ShowUI AndAlso Not StartParams.AutoClose Then
                ElabEx(ex, My.Resources.Lang.ErrorReceivingPunches)
            Else
                AddLog(EventType.Error, "Errore ricezione timbrature", ex)
            End If

        Finally
            ' The dialog is disposed and the field reset here, so later download events from other
            ' callers find TimbDlg Nothing and skip dialog updates.
            If TimbDlg IsNot Nothing Then
                TimbDlg.Dispose()
                TimbDlg = Nothing
            End If
            DM.CloseConnection()

            ' Crea i file di export se richiesto
            ' ----------------------------------
            Select Case ExportAtEnd
                ' UseDefault follows Config.AutoExport, True always exports and False never does.
                ' Export runs from the Finally, so it also happens after a failed download.
                Case TriState.UseDefault
                    If Config.AutoExport Then WriteExportFiles()
                Case TriState.True
                    WriteExportFiles()
            End Select
        End Try
    End Sub

    ''' <summary>
    ''' Appends, never overwrites: errtimbs.txt in DataPath grows across runs with one ToString line
    ''' per malformed record.
    ''' </summary>
    Private Sub WriteWrongAttendanceRecords(ByVal WrongRecords As IEnumerable(Of ZTermWrongAttendanceRecord))
        Using File As New IO.StreamWriter(IO.Path.Combine(DataPath, "errtimbs.txt"), True)
            For Each WrongRecord In WrongRecords
                File.WriteLine(WrongRecord.ToString())
            Next
            File.Flush()
        End Using
    End Sub

    ''' <summary>
    ''' Reacts only to the attendance-log read command and only while a download dialog exists.
    ''' </summary>
    Private Sub Term_DataDownloadStart(sender As Object, e As DataDownloadStartEventArgs)
        If e.Operation = ZPacket.CommandEnum.CMD_ATTLOG_RRQ AndAlso TimbDlg IsNot Nothing Then
            'Inizio download
            TimbDlg.ProgressValue = 0
            TimbDlg.Status = My.Resources.Lang.StartPunchesDownload
        End If
    End Sub

    Private Sub Term_DataDownloadProgress(sender As Object, e As DataDownloadProgressEventArgs)
        ' ProgressMax follows the TotalLen the terminal reports. For example, ReceivedLen 1000 of
        ' TotalLen 4000 shows the bar at a quarter.
        If e.Operation = ZPacket.CommandEnum.CMD_ATTLOG_RRQ AndAlso TimbDlg IsNot Nothing Then
            If TimbDlg.ProgressMax <> e.TotalLen Then
                TimbDlg.ProgressMax = e.TotalLen
            End If
            TimbDlg.ProgressValue = e.ReceivedLen
            TimbDlg.Status = String.Format(My.Resources.Lang.ReceiveProgressFormat, e.ReceivedLen, e.TotalLen)
        End If
    End Sub

    ''' <summary>
    ''' Runs when a terminal finishes sending data. For an attendance-log read it validates the
    ''' device ID and completeness, then stores every punch in one transaction: known users through
    ''' TimbInfo, unknown codes as orphans when allowed. It writes the security log, commits and
    ''' credits the terminal in CurrentDownloadBatch. Every failure sets e.Cancel, rolls back and
    ''' records the terminal as failed.
    ''' </summary>
    Private Sub Term_DataDownloadEnd(sender As Object, e As DataDownloadEndEventArgs)

        Dim TimbCount As Integer = 0
        ' The sender is converted to ZTerm implicitly; the handler is only attached to ZTerm
        ' instances in ScaricoTimbrature.
        Dim Term As ZTerm = sender
        Dim DescrUtente As String

        If Term.NameRequested() Then
            Dim DescrTimb = Term.Name
        End If

        ' Carica le informazioni utili per il calcolo dei turni
        Dim ShiftHelper As ShiftElabHelper = If(Config.ShiftIdentify, New ShiftElabHelper(), Nothing)

        ' Carica elenco utenti db
        ' -----------------------
        Dim DBUsers As DBUsersList = DB.GetAllUsers()

        ' Other operations reaching this handler are ignored, apart from the user list already
        ' loaded above.
        If e.Operation = ZPacket.CommandEnum.CMD_ATTLOG_RRQ Then
            Dim UserInDB As DBUserInfo
            Dim TimbInDB As TimbInfo
            Dim DeviceIDStr As String
            Dim DeviceID As Integer

            Try
                ' Legge l'ID del dispositivo come numero e lo ricalcola in caso sia fuori rango
                DeviceIDStr = If(Term.DeviceIDRequested(), Term.DeviceID(False), "")

                ' A missing or non-numeric device ID raises ApplicationException, which the first
                ' Catch turns into a failed terminal with that message.
                If DeviceIDStr = "" OrElse Not IsNumeric(DeviceIDStr) Then
                    Throw New ApplicationException(My.Resources.Lang.NotNumericDeviceIDError)
                Else
                    ' The numeric string is converted, then clamped to 0..255: "300" becomes 255
                    ' and "-4" becomes 0.
                    DeviceID = DeviceIDStr
                    If DeviceID > 255 Then DeviceID = 255
                    If DeviceID < 0 Then DeviceID = 0
                End If

                'Controlla che il download sia stato completato; se manca anche un solo record non permette
                'il salvataggio del batch (le timbrature saranno riscaricate correttamente al prossimo download)

                If Not (e.DownloadCompleted) Then
                    ' Download interrotto; non effettua le operazioni di cancellazione e salvataggio
                    If TimbDlg IsNot Nothing Then
                        TimbDlg.SetTermError(Term)
                        ' The warning is logged only when a dialog exists, but the cancel and
                        ' failure below apply in every case.
                        AddLog(EventType.Warning, Term, "Download timbrature terminale {0} non terminato")
                    End If
                    ' An incomplete download saves nothing, so no partial batch is stored, and the
                    ' terminal is recorded as failed. Exit Sub still runs the Finally that closes
                    ' the connection.
                    e.Cancel = True
                    CurrentDownloadBatch.OnDeviceFailed(Term)
                    Exit Sub
                End If

                ' Zero records count as a successful download with 0 punches.
                If e.RecordDownloaded = 0 OrElse e.Records Is Nothing OrElse e.Records.Length = 0 Then
                    If Not TimbDlg Is Nothing Then
                        TimbDlg.ProgressEnd()
                        TimbDlg.Status = My.Resources.Lang.NoPunches
                        AddLog(EventType.Info, Term, "Download timbrature terminale : nessuna timbratura")
                    End If
                    ' Credits the terminal with zero punches; no transaction is opened on this
                    ' path.
                    CurrentDownloadBatch.OnDeviceDownloaded(0, Term)
                Else

                    ' Salva le timbrature ricevute
                    If Not Term.Info().DiscardTimbs Then

                        ' Salva le timbrature ricevute
                        If Not TimbDlg Is Nothing Then
                            TimbDlg.ProgressEnd()
                            TimbDlg.Status = My.Resources.Lang.SavingPunches
                            TimbDlg.ProgressMax = e.Records.Length
                            TimbDlg.ProgressValue = 0
                        End If

                        ' One transaction covers every punch of this terminal, so an unknown user
                        ' or a cancel rolls back all of them.
                        DM.CreateTransaction()
                        For Each Rec As AttendanceRecord In e.Records
                            'inserisce timbrature per utenti esistenti in DB
                            UserInDB = DBUsers.GetByCode(Rec.GetUserCode, Nothing)
                            ' A punch is linked to a database user by user code; DBUsers was
                            ' loaded once at the start of this handler.
                            If Not UserInDB Is Nothing Then
                                DescrUtente = UserInDB.Name + " " + UserInDB.Surname
                                ' Each stored punch carries the user ID, the terminal's database
                                ' ID and the current batch ID.
                                TimbInDB = TimbInfo.FromAttendanceRecord(Rec, UserInDB.ID, Term.Info().ID, CurrentDownloadBatch.ID)

                                If ShiftHelper IsNot Nothing Then
                                    ShiftHelper.SetShiftInfo(TimbInDB, False, Nothing)
                                End If
                                ' The shift fields are filled by ShiftHelper, when
                                ' Config.ShiftIdentify created one, before the insert.
                                DB.InsertTimb(TimbInDB, Nothing)

                                'inserisce timbrature per nuovi utenti senza userdb
                            ElseIf Config.AllowOrphanTimbs Then
                                ' Orphan punches are stored with user ID 0 and the raw code, and
                                ' each one is logged as a warning.
                                DescrUtente = Rec.GetUserCode()
                                DB.InsertTimb(Term.Info().ID, Rec.DateTime, 0, Rec.GetUserCode(), Rec.Status, Rec.Type, Rec.WorkCode, CurrentDownloadBatch.ID, TimbDirectionEnum.NotSet, Nothing, Nothing)

                                'Segnala la timbratura senza avvisare l'utente

                                AddLog(EventType.Warning, Term, "Ricevuta timbratura non associabile ad alcun dipendente dal terminale : code=" & Rec.GetUserCode & ", index=" & Rec.UserCodeOld & ", date/time=" & Rec.DateTime & ", function=" & Rec.Status)
                            Else
                                ' Without AllowOrphanTimbs, one unknown user code fails the whole
                                ' terminal and rolls back its punches.
                                Throw New ApplicationException(My.Resources.Lang.ReceivedPunchWithUnknownUserError)
                            End If
                            If Not TimbDlg Is Nothing Then
                                TimbDlg.ProgressIncrease()
                                TimbDlg.Status = String.Format(My.Resources.Lang.PunchOfFormat, DescrUtente, Rec.DateTime)
                                ' DoEvents every 20 punches lets Cancel register. Cancelling
                                ' throws, which rolls back everything saved for this terminal.
                                If TimbCount Mod 20 = 0 Then Application.DoEvents()
                                If TimbDlg.Cancelled Then Throw New ApplicationException(My.Resources.Lang.CancelledOperationByUser)
                            End If
                            TimbCount += 1
                        Next

                    Else
                        ' With DiscardTimbs the punches are not stored, yet they are still written
                        ' to the security log and counted for the terminal in the batch.
                        If Not TimbDlg Is Nothing Then
                            TimbDlg.ProgressEnd()
                            TimbDlg.Status = My.Resources.Lang.DiscardingPunches
                            TimbDlg.ProgressMax = 1
                            TimbDlg.ProgressValue = 1
                        End If
                    End If

                    ' Salva le timbrature ricevute all'interno del file di log sicurezza
                    ' ////////////////////////////////////////////////////////////////////
                    WriteSecurityTimbs(Term, e.Records)
                    ' END SICUREZZA ///////////////////////////////////////////////////////

                    ' Conferma la transazione
                    ' -----------------------
                    DM.CommitTransaction()
                    ' The count is every received record, including orphans and discarded ones.
                    CurrentDownloadBatch.OnDeviceDownloaded(e.Records.Count, Term)
                End If

            Catch ex As ApplicationException
                ' ApplicationException messages, such as a cancel, a bad device ID or an unknown
                ' user, are shown as is. Other exceptions get a generic title; both paths cancel,
                ' roll back and fail the terminal.
                e.Cancel = True
                DM.RollBackTransaction()
                CurrentDownloadBatch.OnDeviceFailed(Term)

                ElabEx(ex, ex.Message)

            Catch ex As Exception
                e.Cancel = True
                DM.RollBackTransaction()
                CurrentDownloadBatch.OnDeviceFailed(Term)

                ElabEx(ex, My.Resources.Lang.ErrorSavingPunchesError_Title)

            Finally
                ' The connection is closed after each download event, including the early Exit
                ' Sub.
                DM.CloseConnection()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' For every terminal with export active and both filename and record format set, appends its
    ''' unexported punches in date/time order to its export file. Each line is formatted by
    ''' ParamField, and each punch is marked Exported in a per-terminal transaction. An optional
    ''' AutoSense value tells, from a punch's position among the user's punches of that day, whether
    ''' it is even or odd.
    ''' </summary>
    Public Function WriteExportFiles() As Boolean
        Dim Text As String = ""
        Dim dr As DataRow
        Dim DTerm As ZTermList
        Dim OutFile As IO.FileStream = Nothing
        Dim StrWr As IO.StreamWriter = Nothing
        Dim TimbsTable As DataTable
        Dim ParField As ParamField
        Dim DeviceUserCode As String
        Dim UserCodeNum As Integer
        Dim TermCodeNum As Integer
        Dim dbCommand As IDbCommand
        Dim LastExportMilliseconds As Long
        Dim DurataParz As New Stopwatch
        Dim Recnum As Integer = 0
        Dim StepErr As Integer = 0
        Dim ErrDescr As String

        'Punto 12: Controllo se viene usato il campo {autosense
        Dim Autosense_Field As Boolean = False
        ' Cache of each user's punches over the export date range, loaded on first use and shared
        ' by all terminals in this run.
        Dim UsersTimb As New UsersTimbInfoList
        Dim DataFrom As Date = Date.MinValue
        Dim DataTo As Date = Date.MaxValue

        Try

            DurataParz.Start()

            ' Aggiorna solo il campo Exported
            dbCommand = DM.CreateCommand("UPDATE Timbs SET Exported = @Exported WHERE ID = @ID", DM.CreateParameter("@Exported", DbType.Boolean, True), DM.CreateParameter("@ID", DbType.Int32, 0))

            DTerm = Terms.Devices

            Using DevicesDlg As New DevicesProgressDialog(DTerm, "Esportazione timbrature...", False, True)
                DevicesDlg.Title = My.Resources.Lang.ExportingPunches

                DevicesDlg.ProgressMax = 2
                ' The dialog is shown only when StartParams.ShowUI is set; otherwise it exists
                ' hidden.
                If (StartParams.ShowUI) Then DevicesDlg.Show(MainFrm)

                'Punto 15: Attenzione caso speciale se esiste un Device che utilizza autosense field come param se no
                'segue il giro normale
                'Verifica se almeno uno dei terminali dichiara un formato che lo utilizza
                For Each objTerm As ZTerm In DTerm
                    ' AutoSense is enabled if at least one qualifying terminal's record format
                    ' contains "{AUTOSENSE", in any letter case.
                    If objTerm.Info.ExportActive AndAlso
                           objTerm.Info().ExportFilenameFormat <> "" AndAlso
                           Not objTerm.Info().ExportRecordFormat Is Nothing AndAlso
                           objTerm.Info().ExportRecordFormat <> "" AndAlso
                           objTerm.Info().ExportRecordFormat.ToUpper.Contains("{AUTOSENSE") Then
                        Autosense_Field = True
                        Exit For
                    End If
                Next

                'Se viene utilizzato il campo {autosense} allora raggruppo i dati in base al medesimo utente
                If Autosense_Field Then

                    ' Builds an OR filter over the qualifying terminals, for example "Device = 3
                    ' OR Device = 7".
                    Dim sWhere As New System.Text.StringBuilder()
                    For Each objTerm As ZTerm In DTerm
                        If objTerm.Info.ExportActive AndAlso
                           objTerm.Info().ExportFilenameFormat <> "" AndAlso
                           Not objTerm.Info().ExportRecordFormat Is Nothing AndAlso
                           objTerm.Info().ExportRecordFormat <> "" Then
                            If sWhere.Length > 0 Then sWhere.Append(" OR ")
                            sWhere.Append("Device = " & objTerm.Info().ID)
                        End If
                    Next

                    'Determina l'intervallo di date delle timbrature ancora da esportare dei terminali interessati
                    If sWhere.Length > 0 Then
                        ' Finds the date span of still-unexported punches on those terminals,
                        ' which bounds the punches loaded for AutoSense.
                        dr = DM.GetDataRow("SELECT MAX(DateTime) AS MaxDate, MIN(DateTime) AS MinDate FROM Timbs WHERE Exported = 0 AND (" & sWhere.ToString & ")")

                        If Not dr.IsNull("MaxDate") Then DataTo = dr.Item("MaxDate")
                        If Not dr.IsNull("MinDate") Then DataFrom = dr.Item("MinDate")

                        'Estremi validi?
                        If DataFrom = Date.MinValue OrElse DataTo = Date.MaxValue Then
                            ' With no unexported punches the MAX/MIN columns are null, the limits
                            ' stay at Date.MinValue/MaxValue, and AutoSense is turned off.
                            Autosense_Field = False
                        Else
                            'Non considero il tempo
                            DataFrom = DataFrom.Date
                            ' Times are dropped here and the load uses DataTo.AddDays(1), so whole
                            ' days are covered: punches from 08:15 on day A to 17:40 on day B load
                            ' from A 00:00 to B+1 00:00.
                            DataTo = DataTo.Date
                        End If

                    Else
                        'Se non ci sono filtri nel caso considero di non farlo
                        Autosense_Field = False

                    End If
                End If
                '================================================================================================

                ' Elenco dei terminali che hanno i parametri di export minimali validi
                For Each CurrTerm As ZTerm In DTerm

                    ' Same qualification test as both scans above; terminals that fail it are
                    ' silently skipped.
                    If CurrTerm.Info.ExportActive AndAlso
                       CurrTerm.Info().ExportFilenameFormat <> "" AndAlso
                       Not CurrTerm.Info().ExportRecordFormat Is Nothing AndAlso
                       CurrTerm.Info().ExportRecordFormat <> "" Then

                        DevicesDlg.CurrentTerm = CurrTerm
                        DevicesDlg.Status = My.Resources.Lang.OpeningExportFile
                        DevicesDlg.ProgressValue = 0

                        DevicesDlg.Refresh()
                        Application.DoEvents()

                        Try
                            ' The transaction groups this terminal's Exported updates.
                            DM.CreateTransaction()

                            'Apro il file
                            StepErr = 1
                            ' Opened in Append mode, which creates a missing file, with
                            ' FileShare.None, so no other process can open the file while this
                            ' terminal is exported.
                            OutFile = New IO.FileStream(CurrTerm.Info().ExportFilename, IO.FileMode.Append, IO.FileAccess.Write, IO.FileShare.None)

                            StepErr = 2
                            StrWr = New IO.StreamWriter(OutFile)

                            ParField = New ParamField(CurrTerm.Info().ExportRecordFormat)
                            DevicesDlg.Status = My.Resources.Lang.ReadingToBeExportedPunches

                            ' StepErr records the last stage reached; the Catch uses it to pick
                            ' the error text.
                            StepErr = 3
                            TimbsTable = DM.GetDataTable("SELECT T.ID AS TimbID, T.Device AS TermID, D.Name AS TermName, D.Code AS TermCode, T.[DateTime] AS [DateTime], T.User AS UserID, U.Code AS UserCode, U.ExportCode AS UserExportCode, U.Name AS UserName, U.Surname AS UserSurname, T.FunctionKey AS Function, T.Source, T.WorkCode, T.ReceiveDate, T.Direction, T.RefDate FROM Timbs AS T LEFT JOIN Devices AS D ON T.Device = D.ID LEFT JOIN Users AS U ON T.User = U.ID WHERE UserCode IS NULL AND T.Device = " & CurrTerm.Info().ID & " AND T.Exported = @Exported ORDER BY T.DateTime", DM.CreateParameter("@Exported", DbType.Boolean, False))

                            StepErr = 4
                            ' Progress is counted in rows for this terminal.
                            DevicesDlg.ProgressMax = TimbsTable.Rows.Count
                            For Each dr In TimbsTable.Rows

                                ' Values are cleared for each row so nothing leaks from the
                                ' previous punch.
                                ParField.ParamValues.Clear()

                                'Punto 12: aggiunge o meno a secondo che sia una timbratura di ingresso
                                If Autosense_Field Then
                                    ' Each user's punches are loaded once. The punch's index
                                    ' within its day sets AutoSense: an even index gives True, an
                                    ' odd one False, and -1 gives "ERR". The first punch of a day,
                                    ' index 0, is True and the second False.
                                    If Not UsersTimb.Contains(CInt(dr.Item("UserID"))) Then
                                        UsersTimb.Add(TimbInfoList.FromDB(dr.Item("UserID"), DataFrom, DataTo.AddDays(1), 0, False))
                                    End If

                                    Dim Index As Integer = UsersTimb.Item(dr.Item("UserID")).GetTimbIndexInDay(dr.Item("DateTime"))
                                    If Index = -1 Then
                                        ParField.ParamValues.Add("AutoSense", "ERR")
                                    ElseIf Index Mod 2 = 0 Then
                                        ParField.ParamValues.Add("AutoSense", True)
                                    Else
                                        ParField.ParamValues.Add("AutoSense", False)
                                    End If
                                End If

                                ' Row columns are added before the computed fields; the UserCode
                                ' added by the row is then overwritten below.
                                ParField.AddParamValues(dr)


                                '*********************************************************************
                                'NumCode (Codice utente numerico)
                                '*********************************************************************
                                ParField.ParamValues.Add("WeekDay", CInt(CDate(dr.Item("DateTime")).DayOfWeek))

                                ' The export code wins over the user code, and "0" is used when
                                ' neither exists. UserNumCode is its numeric value or 0: "0042"
                                ' gives 42, while "A12" gives 0 but keeps UserCode "A12".
                                DeviceUserCode = If(Not dr.IsNull("UserExportCode"), dr.Item("UserExportCode"), Nothing)
                                If DeviceUserCode Is Nothing Then DeviceUserCode = If(Not dr.IsNull("UserCode"), dr.Item("UserCode"), "0")
                                If IsNumeric(DeviceUserCode) Then
                                    UserCodeNum = DeviceUserCode
                                Else
                                    UserCodeNum = 0
                                End If
                                ParField.ParamValues.Add("UserNumCode", UserCodeNum)

                                If ParField.ParamValues.ContainsKey("UserCode") Then
                                    ParField.ParamValues("UserCode") = DeviceUserCode
                                Else
                                    ParField.ParamValues.Add("UserCode", DeviceUserCode)
                                End If

                                ' Aggiunge il campo TermCodeAsNum (codice numerico del terminale)
                                If Not dr.IsNull("TermCode") AndAlso IsNumeric(dr.Item("TermCode")) Then
                                    ' A missing or non-numeric terminal code exports TermCodeAsNum
                                    ' as 0.
                                    TermCodeNum = CInt(dr.Item("TermCode"))
                                Else
                                    TermCodeNum = 0
                                End If
                                ParField.ParamValues.Add("TermCodeAsNum", TermCodeNum)
                                ' The line is written and flushed before the punch is marked
                                ' exported.
                                StrWr.WriteLine(ParField.ToString())
                                StrWr.Flush()

                                ' Marks only the punch just written, inside the terminal's
                                ' transaction.
                                DM.SetParameter(dbCommand, "@ID", dr.Item("TimbID"))
                                DM.Execute(dbCommand)

                                Recnum += 1

                                ' Dialog updates are throttled to once every 250 ms of the shared
                                ' stopwatch.
                                If DurataParz.ElapsedMilliseconds - LastExportMilliseconds > 250 Then
                                    DevicesDlg.ProgressValue = Recnum
                                    DevicesDlg.Status = String.Format(My.Resources.Lang.PunchesExportProgressFormat, Recnum, TimbsTable.Rows.Count, dr.Item("DateTime"))
                                    DevicesDlg.Refresh()
                                    Application.DoEvents()
                                    LastExportMilliseconds = DurataParz.ElapsedMilliseconds
                                End If
                            Next

                            DM.CommitTransaction()

                        Catch ex As Exception
                            ' The transaction is committed here too, so punches already written
                            ' before the error keep Exported set.
                            DM.CommitTransaction()
                            DevicesDlg.SetTermError(CurrTerm)

                            ' The message follows the last StepErr value set before the failure;
                            ' any unlisted value gets a generic text with the export filename.
                            Select Case StepErr
                                Case 0
                                    ErrDescr = String.Format(My.Resources.Lang.PunchesExportErrDescr0Format, CurrTerm.Info().ExportFilename)
                                Case 1
                                    ErrDescr = String.Format(My.Resources.Lang.PunchesExportErrDescr1Format, CurrTerm.Info().ExportRecordFormat)
                                Case 2
                                    ErrDescr = String.Format(My.Resources.Lang.PunchesExportErrDescr2Format, CurrTerm.Info().ExportFilename)
                                Case 3
                                    ErrDescr = String.Format(My.Resources.Lang.PunchesExportErrDescr3Format, CurrTerm.Info().ExportFilename)
                                Case 4
                                    ErrDescr = String.Format(My.Resources.Lang.PunchesExportErrDescr4Format, CurrTerm.Info().ExportFilename)
                                Case Else
                                    ErrDescr = String.Format(My.Resources.Lang.PunchesExportErrDescrUnknownFormat, CurrTerm.Info().ExportFilename)
                            End Select

                            ElabEx(ex, ErrDescr)

                        Finally
                            ' The writer is flushed and disposed before the stream, and both
                            ' fields are reset to Nothing so the next terminal opens fresh ones.
                            If StrWr IsNot Nothing Then
                                StrWr.Flush()
                                StrWr.Dispose()
                                StrWr = Nothing
                            End If
                            If OutFile IsNot Nothing Then
                                OutFile.Dispose()
                                OutFile = Nothing
                            End If

                            DurataParz.Stop()
                        End Try

                    End If
                Next
            End Using

            ' True even when individual terminals failed, since their errors were handled in the
            ' inner Catch; False only for failures outside it.
            Return True

        Catch ex As Exception
            ElabEx(ex, String.Format(My.Resources.Lang.ErrorWritingFileFormat, Text))
            Return False

        Finally
            DM.CloseConnection()
        End Try

    End Function

    ''' <summary>
    ''' Appends an audit trail to SecurityZTerms.txt in DataPath: a "#" header naming the terminal,
    ''' then one semicolon-separated line per received record. The fixed it-IT culture keeps dates
    ''' and numbers in one format whatever the PC's settings.
    ''' </summary>
    Private Sub WriteSecurityTimbs(ByVal Term As ZTerm, ByVal Records As AttendanceRecord())
        Dim Writer As IO.StreamWriter = Nothing
        ' 0 is written when the terminal's device ID is not available.
        Dim DeviceID As Integer = If(Term.DeviceIDRequested(), Term.DeviceID(False), 0)
        Dim DtFo As Globalization.CultureInfo = Globalization.CultureInfo.GetCultureInfo("it-IT")

        Try
            Writer = New IO.StreamWriter(IO.Path.Combine(DataPath, "SecurityZTerms.txt"), True)

            Writer.WriteLine(String.Format(DtFo, "# Ricezione terminale ""{0}"", ID = {1}. Data/ora: {2}", Term.StandardName, DeviceID, Now))
            For Each Rec As AttendanceRecord In Records
                ' Field order: device ID; user code; date/time; status; work code; attendance type
                ' name.
                Writer.WriteLine(String.Format(DtFo, "{0};{1};{2};{3};{4};{5}", DeviceID, Rec.GetUserCode(), Rec.DateTime, Rec.Status, Rec.WorkCode, Rec.Type.ToString()))
            Next

        Finally
            If Writer IsNot Nothing Then
                Writer.Flush()
                Writer.Close()
                Writer.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same file and line layout as the network variant, for punches read from a USB file; the
    ''' header marks the USB source.
    ''' </summary>
    Private Sub WriteSecurityTimbs(ByVal Term As ZTerm, ByVal Records As TimbFileRecordList)
        Dim Writer As IO.StreamWriter = Nothing
        Dim DeviceID As Integer = If(Term.DeviceIDRequested(), Term.DeviceID(False), 0)
        Dim DtFo As Globalization.CultureInfo = Globalization.CultureInfo.GetCultureInfo("it-IT")

        Try
            Writer = New IO.StreamWriter(IO.Path.Combine(DataPath, "SecurityZTerms.txt"), True)

            Writer.WriteLine(String.Format(DtFo, "# Ricezione terminale (USB) ""{0}"", ID = {1}. Data/ora: {2}", Term.StandardName, DeviceID, Now))
            For Each Rec As TimbFileRecordInfo In Records
                Writer.WriteLine(String.Format(DtFo, "{0};{1};{2};{3};{4};{5}", DeviceID, Rec.UserCode, Rec.DateTime, Rec.Status, Rec.WorkCode, Rec.AttendanceType.ToString()))
            Next

        Finally
            If Writer IsNot Nothing Then
                Writer.Flush()
                Writer.Close()
                Writer.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>Cerca i drive rimovibili presenti e, se sono più di uno, chiede all'utente quale utilizzare</summary>
    Private Function SelectUSBDisk(Optional ByVal ShowNoDiskMessage As Boolean = True) As String
        ' Only removable drives that report IsReady count. No drive returns Nothing, with an
        ' optional warning; a single drive returns its Name, such as "E:\"; several drives let the
        ' user choose, and cancelling returns Nothing.
        Dim Dsks As New DriveList

        For Each Drv As IO.DriveInfo In My.Computer.FileSystem.Drives
            If Drv.DriveType = IO.DriveType.Removable AndAlso Drv.IsReady Then Dsks.Add(Drv)
        Next

        Select Case Dsks.Count
            Case 0 ' Nessuna chiavetta USB rilevata
                If ShowNoDiskMessage Then MessageBox.Show(My.Resources.Lang.NoUSBDiskMessage_Text, My.Resources.Lang.NoUSBDiskMessage_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return Nothing
            Case 1 ' Una chiavetta USB rilevata
                Return Dsks(0).Name
            Case Else ' Più chiavette rilevate
                Using Dlg As New USBDriveSelectDialog(Dsks)

                    ' Selezione del drive
                    If Dlg.ShowDialog() = DialogResult.OK Then
                        Return Dlg.SelectedDrive.Name
                    Else
                        Return Nothing
                    End If
                End Using
        End Select
    End Function

    ''' <summary>
    ''' Imports punch files named "*_attlog.dat" from a removable drive's root, or one file chosen
    ''' in a dialog, into a new download batch. Each file maps to a terminal through its name and is
    ''' stored in its own transaction. Duplicates are counted through SQLite changes(). On success
    ''' the file is renamed to .bak; failed or unmatched files stay in place.
    ''' </summary>
    Public Function USBDownloadTimbs(Optional ByVal DiskName As String = Nothing) As Boolean
        Dim RowsList As New List(Of IO.FileInfo)
        Dim DatFile As IO.FileInfo
        Dim FileNameLen As Integer
        Dim SerNum As String
        Dim Term As ZTerm
        Dim StrStr As IO.StreamReader = Nothing
        Dim CurrTimbLine As String
        Dim CurrTimb As TimbFileRecordInfo
        Dim DBUsers As DBUsersList = Nothing
        Dim UserInDB As DBUserInfo
        Dim DescrUtente As String
        Dim TimbInDB As TimbInfo
        Dim Files As IO.FileInfo() = Nothing
        Dim Row As Integer
        Dim RecCount As Integer
        Dim DupeCount As Integer

        Dim DurataParz As New Stopwatch
        Dim orphanTimbCounter As Integer
        Dim TimbList As New TimbFileRecordList
        Dim ParzDlg As New WaitDialog(MainFrm)
        Dim FileNo As Integer
        Dim ShiftHelper As ShiftElabHelper = If(Config.ShiftIdentify, New ShiftElabHelper(), Nothing)

        Try
            ' A DiskName given by the caller is only used in titles: Files stays Nothing and the
            ' file dialog below opens.
            If DiskName Is Nothing Then
                DiskName = SelectUSBDisk(False)

                If Not DiskName Is Nothing Then
                    Dim Dsk As New IO.DriveInfo(DiskName)

                    ' Cerca i file delle timbrature nella radice del disco
                    Files = Dsk.RootDirectory.GetFiles("*_attlog.dat")

                End If
            End If

            ' The dialog is the fallback when no drive was chosen, the drive has no matching
            ' files, or a DiskName was passed in.
            If (Files Is Nothing OrElse Files.Length = 0) Then
                Using ofd As New OpenFileDialog
                    With ofd
                        .Title = My.Resources.Lang.OpenTimbFile_Title
                        .Filter = My.Resources.Lang.OpenTimbFile_Filter
                        .DefaultExt = "dat"

                        If .ShowDialog() = DialogResult.OK Then
                            ' The extension is checked case-insensitively, but the "_attlog"
                            ' suffix is case-sensitive. The chosen path replaces DiskName in
                            ' titles and the batch name.
                            If String.Compare(IO.Path.GetExtension(.FileName), ".dat", True) = 0 AndAlso IO.Path.GetFileNameWithoutExtension(.FileName).EndsWith("_attlog") Then
                                ReDim Files(0)
                                Files(0) = New IO.FileInfo(.FileName)
                                DiskName = .FileName

                            Else
                                MessageBox.Show(MainFrm, My.Resources.Lang.OpenTimbFile_ErrFilename, My.Resources.Lang.ErrorExecuting, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Return False
                            End If
                        Else
                            Return False
                        End If
                    End With
                End Using
            End If

            DBUsers = DB.GetAllUsers()
            ParzDlg.Title = String.Format(My.Resources.Lang.LoadingPunchesFromFormat, DiskName)
            ParzDlg.Status = My.Resources.Lang.Preparing
            ParzDlg.Show()

            Dim DownloadBatchTitle As String = String.Format(My.Resources.Lang.PendriveBatchNameFormat, DiskName)
            ' USB batches are always recorded as manual (IsAuto False).
            CurrentDownloadBatch = New DownloadBatchInfo() With {.ID = DB.InsertDownloadBatch(False, DownloadBatchTitle, Nothing)}

            For Each DatFile In Files
                ParzDlg.Progress = 0
                ParzDlg.Status = String.Format(My.Resources.Lang.OpeningFileFormat, DatFile.Name)

                ' Carica il codice terminale dal nome del file; il file ha questo formato:
                ' 'SERNUM_XXXX_attlog.dat', dove XXXX è il numero del terminale
                TimbList.Clear()
                ' The terminal key is the text before the last underscore: "0042_attlog.dat" gives
                ' "0042".
                FileNameLen = DatFile.Name.LastIndexOf("_")
                SerNum = DatFile.Name.Substring(0, FileNameLen)

                ' A numeric key under 6 characters is a terminal code. Anything else is a serial
                ' number, looked up among configured terminals first and then through
                ' DownloadTermBySerialNumber.
                If IsNumeric(SerNum) AndAlso SerNum.Length < 6 Then
                    Term = Terms.Devices.GetByCode(SerNum, Nothing)
                Else
                    Term = Terms.Devices.GetBySerialNumber(SerNum)

                    ' Se il numero seriale del file non corrisponde ad alcun terminale configurato,
                    ' cerca il terminale direttamente tramite il numero seriale
                    If Term Is Nothing Then Term = Terms.DownloadTermBySerialNumber(SerNum, False)
                End If

                If Not Term Is Nothing Then
                    ' Snapshot of the orphan counter, restored if this file is rolled back.
                    Dim FileOrphansFrom As Integer = orphanTimbCounter
                    Try
                        DM.CreateTransaction()

                        ' -1 lets the error message say the failure happened while opening the
                        ' file, before any line was read.
                        Row = -1 ' Prima della riga ZERO

                        StrStr = New IO.StreamReader(DatFile.FullName)
                        ' Progress is measured in bytes read from the file.
                        ParzDlg.ProgressMax = StrStr.BaseStream.Length

                        DurataParz.Start()

                        RecCount = 0
                        DupeCount = 0

                        ' Inizio scaricamento timbrature
                        ' ==============================
                        While Not StrStr.EndOfStream

                            CurrTimbLine = StrStr.ReadLine()
                            Row += 1
                            ' Every parsed line goes into TimbList for the security log, whether
                            ' it turns out new, duplicate or orphan. A line that fails to parse
                            ' aborts the whole file.
                            CurrTimb = New TimbFileRecordInfo(CurrTimbLine)
                            TimbList.Add(CurrTimb)

                            'Se l'utente della timbratura è in DB trova id utente e aggiunge timbratura associata
                            UserInDB = DBUsers.GetByCode(CurrTimb.UserCode, Nothing)

                            If Not UserInDB Is Nothing Then
                                DescrUtente = UserInDB.Name + " " + UserInDB.Surname
                                TimbInDB = TimbInfo.FromTimbFileRecord(CurrTimb, UserInDB.ID, Term.Info().ID, CurrentDownloadBatch.ID)
                                FileNo = DB.InsertTimb(TimbInDB, Nothing)

                                ' Only new punches of known users are counted in RecCount and
                                ' passed to shift identification. A duplicate only increases
                                ' DupeCount. INSERT OR IGNORE changed no row for a duplicate (the
                                ' returned rowid can't tell: the first punch's ID may equal the batch ID).
                                If CLng(DM.ExecuteScalar("SELECT changes()")) > 0 Then
                                    ' Inserita timbratura
                                    If ShiftHelper IsNot Nothing Then ShiftHelper.SetShiftInfo(TimbInDB, True, DM)
                                    ' Only new known-user punches are credited to the terminal in
                                    ' the batch.
                                    RecCount += 1
                                Else
                                    ' Timbratura già presente
                                    DupeCount += 1
                                End If
                            Else
                                ' Segnala la timbratura senza avvisare l'utente
                                DescrUtente = CurrTimb.UserCode
                                ' Unlike the network download, orphans are always stored here,
                                ' without the AllowOrphanTimbs check, and changes() again
                                ' separates new rows from duplicates.
                                FileNo = DB.InsertTimb(Term.Info().ID, CurrTimb.DateTime, 0, CurrTimb.UserCode, CurrTimb.Status, CurrTimb.AttendanceType, CurrTimb.WorkCode, CurrentDownloadBatch.ID, TimbDirectionEnum.NotSet, Nothing, Nothing)
                                If CLng(DM.ExecuteScalar("SELECT changes()")) > 0 Then
                                    orphanTimbCounter += 1
                                Else
                                    DupeCount += 1
                                End If

                                ' The warning is logged for every orphan line, duplicates
                                ' included.
                                AddLog(EventType.Warning, Term, "Ricevuta timbratura non associabile ad alcun dipendente dal terminale: code=" & CurrTimb.UserCode & ", date/time=" & CurrTimb.DateTime & ", function=" & CurrTimb.Status)

                            End If

                            ' The dialog is updated at most every 200 ms; Restart begins the next
                            ' interval.
                            If Not ParzDlg Is Nothing AndAlso DurataParz.ElapsedMilliseconds > 200 Then
                                DurataParz.Restart()
                                ParzDlg.Progress = StrStr.BaseStream.Position
                                ParzDlg.Status = String.Format(My.Resources.Lang.PunchOfFormat, DescrUtente, CurrTimb.DateTime)
                                Application.DoEvents()
                                If ParzDlg.Cancelled Then
                                    ' The exception is caught per file, so cancelling rolls back
                                    ' the current file; the loop then continues with the next one.
                                    Throw New ApplicationException(My.Resources.Lang.CancelledOperationByUser)
                                End If
                            End If

                        End While

                        ' The reader is closed before committing and before the file is renamed
                        ' below, since the rename needs the file closed.
                        If StrStr IsNot Nothing Then
                            StrStr.Dispose()
                            StrStr = Nothing
                        End If

                        ' Each file has its own transaction, so earlier files stay saved if a
                        ' later one fails.
                        DM.CommitTransaction()

                        'Visualizza il numero di timbrature duplicate
                        If DupeCount > 0 Then MessageBox.Show(String.Format(My.Resources.Lang.DupePunchesFoundMessage_TextFormat, DatFile.Name, DupeCount), My.Resources.Lang.DupePunchesFoundMessage_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        ' ////////////////////////////////////////////////////////////////////
                        WriteSecurityTimbs(Term, TimbList)
                        ' END SICUREZZA ///////////////////////////////////////////////////////

                        ' Sposta il file elaborato
                        Try
                            ' An older .bak is replaced. A failed rename is only reported: the
                            ' punches stay committed, and a later import of the same file would
                            ' find them as duplicates.
                            Dim BakFile As String = DatFile.FullName & ".bak"
                            If IO.File.Exists(BakFile) Then
                                IO.File.Delete(BakFile)
                            End If
                            DatFile.MoveTo(BakFile)

                        Catch ex As Exception
                            ElabEx(ex, String.Format(My.Resources.Lang.ErrorRenamingPendriveFileFormat, DatFile.FullName))
                        End Try

                        CurrentDownloadBatch.OnDeviceDownloaded(RecCount, Term)

                    Catch ex As Exception
                        DM.RollBackTransaction()
                        ' Punches whose terminal cannot be resolved never open a transaction; the
                        ' batch records a failure described by the unmatched key, and the file is
                        ' left untouched.
                        orphanTimbCounter = FileOrphansFrom ' the file's orphans were rolled back too
                        CurrentDownloadBatch.OnDeviceFailed(Term)

                        ' The row in the message is 1-based (Row + 1).
                        ElabEx(ex, String.Format(My.Resources.Lang.ErrorImportingPunchesFormat, DatFile.Name, If(Row < 0, " " & My.Resources.Lang.DuringFileOpening, String.Format(" " & My.Resources.Lang.AtRowFormat.ToLower(), Row + 1))))

                    Finally
                        If StrStr IsNot Nothing Then
                            StrStr.Dispose()
                            StrStr = Nothing
                        End If

                        DurataParz.Stop()
                    End Try


                Else
                    'Il file non corrisponde ad alcun terminale noto
                    CurrentDownloadBatch.OnDeviceFailed(String.Format(My.Resources.Lang.DeviceWithCodeNotFoundFormat, SerNum))
                    MessageBox.Show(String.Format(My.Resources.Lang.DeviceWithCodeNotFoundMessage_TextFormat, DatFile.Name, SerNum), My.Resources.Lang.DeviceWithCodeNotFoundMessage_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

            Next
            ' The batch totals are saved once after all files, then summarized: files loaded, new
            ' punches and, when there are any, orphans.
            DB.UpdateDownloadBatch(CurrentDownloadBatch, Nothing)
            MessageBox.Show(String.Format(If(CurrentDownloadBatch.OKDeviceCount = 1, My.Resources.Lang.PunchesFileLoadedFormat, My.Resources.Lang.PunchesFilesLoadedFormat) & ", " & If(CurrentDownloadBatch.TimbCount = 1, My.Resources.Lang.ImportedNewPunchFormat, My.Resources.Lang.ImportedNewPunchesFormat).ToLower() & "{2}",
                                         CurrentDownloadBatch.OKDeviceCount, CurrentDownloadBatch.TimbCount, If(orphanTimbCounter > 0, String.Format(My.Resources.Lang.FoundOrphanTimbsFormat, orphanTimbCounter), "")),
                            My.Resources.Lang.PunchesImportingEnd_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)

            Return True

        Catch ex As Exception
            ElabEx(ex, String.Format(My.Resources.Lang.ErrorLoadingPunchesFromDiskFormat, If(DiskName, "NULL")))
            Return False

        Finally
            ' The wait dialog is disposed on every exit path.
            If ParzDlg IsNot Nothing Then
                ParzDlg.Dispose()
                ParzDlg = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Writes user.dat, and template.fp10.1 when there are fingerprints, to a removable drive's
    ''' root or to a chosen folder. user.dat holds three fixed superuser records at indexes 1 to 3,
    ''' then each active user that SetUser accepts, at consecutive indexes. Fingerprint records
    ''' reference those indexes, so user indexes and fingerprint links must be built in the same
    ''' pass.
    ''' </summary>
    Public Function USBUploadAnagrafica() As Boolean
        Dim DiskName As String
        Dim Path As String = Nothing
        Dim UserFile, FingerFile As IO.FileInfo
        Dim UserFs, FpFs As IO.FileStream
        Dim DBUsers As DBUsersList
        Dim UserOnDev As UserInfo
        Dim Buf As Byte()
        Dim Fingerprints As New DBFingerprintList
        ' Device indexes start at 1 and are given only to records actually written.
        Dim CurIndex As UShort = 1
        Dim FilesDlg As New WaitDialog(MainFrm)
        Dim UsersCount As Integer = 0

        Try
            ' Determina il disco rimovibile da utilizzare
            ' ===========================================
            DiskName = SelectUSBDisk(False)

            ' Without a ready removable drive a folder is chosen instead; cancelling that dialog
            ' returns False.
            If Not DiskName Is Nothing Then

                ' Usa un disco rimovibile come contenitore
                ' ----------------------------------------
                Dim Device As New IO.DriveInfo(DiskName)
                Path = Device.RootDirectory.FullName

                UserFile = New IO.FileInfo(IO.Path.Combine(Path, "user.dat"))
                FingerFile = New IO.FileInfo(IO.Path.Combine(Path, "template.fp10.1"))

            Else
                ' Usa una cartella come contenitore
                ' ---------------------------------
                Using Fbd As New FolderBrowserDialog()
                    With Fbd ' Configurazione Dialogo
                        .Description = My.Resources.Lang.OpenTimbFile_Title
                        .ShowNewFolderButton = True
                        ' Visualizza finestra di selezione e se viene premuto 'Cancel', esce
                        If .ShowDialog() = DialogResult.OK Then
                            Path = .SelectedPath

                            UserFile = New IO.FileInfo(IO.Path.Combine(Path, "user.dat"))
                            FingerFile = New IO.FileInfo(IO.Path.Combine(Path, "template.fp10.1"))

                        Else
                            Return False
                        End If
                    End With
                End Using
            End If

            ' Se l'anagrafica è già presente, chiede specificatamente di sovrascriverla
            If UserFile.Exists OrElse FingerFile.Exists Then
                ' Existing files are overwritten only after the user confirms; any other answer
                ' returns False.
                If MessageBox.Show(String.Format(My.Resources.Lang.UsersRegistryFileAlreadyPresentMessage_TextFormat, Path), My.Resources.Lang.UsersRegistryFileAlreadyPresentMessage_Title, MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) <> DialogResult.OK Then Return False
            End If

            ' Legge gli utenti del database
            ' -----------------------------
            FilesDlg.Title = My.Resources.Lang.ExportingUsersRegistry
            FilesDlg.Status = My.Resources.Lang.ReadingUsers
            FilesDlg.Show()
            DBUsers = DB.GetAllUsers

            ' UsersCount counts active users plus their fingerprints and feeds the progress
            ' maximum.
            For Each User As DBUserInfo In DBUsers
                If User.Active Then ' Considera solo gli utenti attivi
                    UsersCount += 1

                    ' Carica anche le impronte digitali
                    For Each Fp In User.Fingerprints
                        ' Fingerprints are gathered only from active users.
                        Fingerprints.Add(Fp)
                        UsersCount += 1
                    Next
                End If
            Next

            FilesDlg.ProgressMax = UsersCount + 2

            ' Crea i files sul disco
            ' ----------------------
            FilesDlg.Status = My.Resources.Lang.WritingUsers
            ' FileMode.Create truncates any existing user.dat.
            UserFs = New IO.FileStream(UserFile.FullName, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)
            Try
                Try

                    ' Scrive gli utenti amministrativi
                    ' --------------------------------
                    UserOnDev = New UserInfo()
                    ' The second record repeats the first with its code cut to five characters,
                    ' matching the five-character handling in InviaUtenti; the third uses the
                    ' other superuser triple used there.
                    UserOnDev.Index = CurIndex
                    UserOnDev.Code = "677789"
                    UserOnDev.Name = "PW Admin"
                    UserOnDev.Password = "79"
                    UserOnDev.Privilege = UserPrivileges.Superuser
                    UserOnDev.Valid = True
                    ' Every record is serialized with the same UsersRecordFormat value, so all
                    ' records in the file share one layout.
                    Buf = UserOnDev.GetRawBuf(CType(1, UsersRecordFormat))
                    UserFs.Write(Buf, 0, Buf.Length)
                    FilesDlg.ProgressIncrease()
                    CurIndex += 1

                    UserOnDev = New UserInfo()
                    UserOnDev.Index = CurIndex
                    UserOnDev.Code = "67778"
                    UserOnDev.Name = "PW Admin"
                    UserOnDev.Password = "79"
                    UserOnDev.Privilege = UserPrivileges.Superuser
                    UserOnDev.Valid = True
                    Buf = UserOnDev.GetRawBuf(CType(1, UsersRecordFormat))
                    UserFs.Write(Buf, 0, Buf.Length)
                    FilesDlg.ProgressIncrease()
                    CurIndex += 1

                    UserOnDev = New UserInfo()
                    UserOnDev.Index = CurIndex
                    UserOnDev.Code = "262899"
                    UserOnDev.Name = "Admin"
                    UserOnDev.Password = "72"
                    UserOnDev.Privilege = UserPrivileges.Superuser
                    UserOnDev.Valid = True
                    Buf = UserOnDev.GetRawBuf(CType(1, UsersRecordFormat))
                    UserFs.Write(Buf, 0, Buf.Length)
                    FilesDlg.ProgressIncrease()
                    CurIndex += 1

                    ' Scrive gli utenti PW
                    ' --------------------
                    For Each User As DBUserInfo In DBUsers
                        If User.Active Then ' Considera solo gli utenti attivi
                            UserOnDev = New UserInfo()
                            ' With no terminal, SetUser applies the default limits 24 and 9. A
                            ' rejected user gets no index and no Tag, and the fingerprint loop
                            ' skips it. For example, with users A, B (12-character code) and C, A
                            ' gets index 4 and C gets index 5.
                            If SetUser(Nothing, User, UserOnDev) Then
                                UserOnDev.Index = CurIndex
                                ' Tag links the database user to the record just written, so its
                                ' fingerprints can use its device index.
                                User.Tag = UserOnDev
                                Buf = UserOnDev.GetRawBuf(CType(1, UsersRecordFormat))
                                UserFs.Write(Buf, 0, Buf.Length)
                                FilesDlg.ProgressIncrease()
                                CurIndex += 1
                            End If
                        End If
                    Next

                    UserFs.Flush()
                    UserFs.Close()
                    UserFs.Dispose()
                    UserFs = Nothing
                Catch ex As Exception
                    ' Any write failure is reported with the full path of user.dat.
                    Throw New ApplicationException(String.Format(My.Resources.Lang.ErrorWritingFileFormat, UserFile.FullName), ex)
                End Try
            Finally
                If UserFs IsNot Nothing Then
                    UserFs.Dispose()
                    UserFs = Nothing
                End If
            End Try

            If Fingerprints.Count > 0 Then
                ' Crea files impronte digitali
                ' ----------------------------
                FilesDlg.Status = My.Resources.Lang.WritingFingerprints
                FpFs = New IO.FileStream(FingerFile.FullName, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)
                Try
                    Try

                        ' Scrive le impronte utente
                        For Each Fp As DBFingerprintInfo In Fingerprints
                            ' Fingerprints of users not written to the users file are skipped
                            If Fp.User.Tag Is Nothing Then Continue For

                            ' Lunghezza impronta  (2 bytes)
                            Buf = BitConverter.GetBytes(CUShort(Fp.Fingerprint.Length + 6))
                            ' The leading length counts the template plus the 6 header bytes
                            ' (length, user index, finger), so a 500-byte template is stored as
                            ' 506.
                            FpFs.Write(Buf, 0, 2)

                            ' Indice utente
                            Buf = BitConverter.GetBytes(CType(Fp.User.Tag, UserInfo).Index)
                            ' The user index is written as two bytes in the machine's byte order
                            ' (BitConverter).
                            FpFs.Write(Buf, 0, 2)

                            ' Indice della impronta
                            Buf = New Byte(1) {}
                            ' The finger index byte is followed by a constant second byte of 1.
                            Buf(0) = Fp.FingerIndex
                            Buf(1) = 1
                            FpFs.Write(Buf, 0, 2)

                            ' Scrive l'impronta digitale
                            FpFs.Write(Fp.Fingerprint, 0, Fp.Fingerprint.Length)
                            FilesDlg.ProgressIncrease()
                        Next

                        FpFs.Flush()
                        FpFs.Close()
                        FpFs.Dispose()
                        FpFs = Nothing

                    Catch ex As Exception
                        Throw New ApplicationException(String.Format(My.Resources.Lang.ErrorWritingFileFormat, FingerFile.FullName), ex)
                    End Try

                Finally
                    If FpFs IsNot Nothing Then
                        FpFs.Dispose()
                        FpFs = Nothing
                    End If
                End Try
            Else
                FilesDlg.Status = My.Resources.Lang.DeletingFingerprintsFile
                ' Without fingerprints, an older template file is deleted so it does not remain
                ' beside the new user.dat.
                If FingerFile.Exists Then FingerFile.Delete()
            End If

            Return True

        Catch ex As Exception
            ' The wait dialog is disposed before the error is shown; the Finally then finds it
            ' Nothing.
            If FilesDlg IsNot Nothing Then
                FilesDlg.Dispose()
                FilesDlg = Nothing
            End If

            ElabEx(ex, String.Format(My.Resources.Lang.ErrorWritingUsersRegistryToDiskFormat, If(Path, "NULL")))

            Return False

        Finally
            If FilesDlg IsNot Nothing Then
                FilesDlg.Dispose()
                FilesDlg = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Chooses the file-name resource: per user (surname and name), per group when a group code is
    ''' given, or for all users. Concatenating "" makes a Nothing group code count as empty.
    ''' </summary>
    Private Function GetFilename(ByVal Path As String, ByVal User As DBUserInfo, ByVal UserGroupCode As String, ByVal Month As Date, ByVal FileExtension As String) As String
        If User Is Nothing Then
            If (UserGroupCode & "").Length > 0 Then
                GetFilename = IO.Path.Combine(Path, String.Format(My.Resources.Lang.TimeCardFilenameFormatByGroup, Month, UserGroupCode, FileExtension))
            Else
                GetFilename = IO.Path.Combine(Path, String.Format(My.Resources.Lang.TimeCardFilenameFormatAll, Month, FileExtension))
            End If
        Else
            GetFilename = IO.Path.Combine(Path, String.Format(My.Resources.Lang.TimeCardFilenameFormatByUser, Month, User.Surname, User.Name, FileExtension))
        End If
    End Function

    ''' <summary>Genera i time card per gli utenti selezionati in vari formati</summary>
    ''' <param name="Path">Cartella di destinazione</param>
    ''' <param name="Year">Anno di riferimento</param>
    ''' <param name="Month">Mese del timecard (1-12)</param>
    ''' <param name="Format">Formato di output (Excel, PDF, Word o immagine)</param>
    ''' <param name="FileOption">Spezza i files per singolo utente o genera un unico file con tutti</param>
    ''' <param name="GroupCode">Codice del gruppo da utilizzare come filtro (vuoto per tutti gli utenti)</param>
    ''' <returns>True se i file sono stati scritti correttamente, False in caso di errore durante la generazione</returns>
    Public Function TimeCardGenerate(ByVal Path As String, ByVal Year As Integer, ByVal Month As Byte,
                                     ByVal Format As TimeCardFormatEnum,
                                     ByVal FileOption As TimeCardFileOptionEnum,
                                     ByVal GroupCode As String,
                                     ByVal ShowUI As Boolean,
                                     ByVal SynchronizingForm As Form) As Boolean
        ' Renders time cards for one month either as one file, for all users or the given group,
        ' or as one file per active user. One TimeCardCalc and one LocalReport are reused for
        ' every file, with InitLocalReport called before each calculation.
        Dim Calc As TimeCardCalc
        Dim Rep As LocalReport
        Dim Users As DBUsersList
        Dim Filters As TimeCardCalc.SelectionInfo
        Dim SStr, FStr, FName As String
        Dim FS As IO.FileStream = Nothing
        Dim OutStream As Byte()
        ' Always the first day of the month; a Month outside 1 to 12 throws here and the Catch
        ' returns False.
        Dim RefDate As New Date(Year, Month, 1)
        Dim WaitDlg As WaitDialog = Nothing
        Dim UserCounter As Integer = 0

        Try
            'Visualizza il wait dialog
            If ShowUI Then
                WaitDlg = New WaitDialog() With {.Title = My.Resources.Lang.TimeCardGeneratingDialog_Title, .Status = My.Resources.Lang.TimeCardGeneratingDialog_StatusPreparing}
                WaitDlg.Show()
                WaitDlg.TopMost = True

                Application.DoEvents()
            End If

            ' The enum name is the render format passed to LocalReport.Render, and SStr is the
            ' matching file extension: PDF renders "PDF" into a ".pdf" file.
            FStr = Format.ToString()
            Select Case Format
                Case TimeCardFormatEnum.Excel
                    SStr = "xls"
                Case TimeCardFormatEnum.PDF
                    SStr = "pdf"
                Case TimeCardFormatEnum.Word
                    SStr = "doc"
                Case TimeCardFormatEnum.Image
                    SStr = "png"
                Case Else
                    Throw New ArgumentException(String.Format(My.Resources.Lang.InvalidFormat, Format.ToString()))
            End Select

            If Not IO.Directory.Exists(Path) Then
                ' A missing destination folder is created, including its parents.
                IO.Directory.CreateDirectory(Path)
            End If

            ' Crea e inizializza il calcolatore e il report
            ' ---------------------------------------------
            Calc = New TimeCardCalc(SynchronizingForm)
            Rep = New LocalReport()

            If FileOption = TimeCardFileOptionEnum.OneFileOnly Then
                '#######################################################################
                '# Crea un'unica stampa da tutti gli utenti selezionati
                '#######################################################################

                If WaitDlg IsNot Nothing Then
                    WaitDlg.ProgressMax = 1
                    WaitDlg.Status = String.Format(My.Resources.Lang.TimeCardGeneratingDialog_Status, 1, 1)
                End If

                ' Carica il group code corrente
                If (GroupCode & "").Length > 0 Then
                    ' Group or all-user selection for the single combined file; LoadLastUsedValues
                    ' then applies the stored options.
                    Filters = TimeCardCalc.SelectionInfo.CreateForUserGroup(GroupCode, RefDate)
                Else
                    Filters = TimeCardCalc.SelectionInfo.CreateForAllUsers(RefDate)
                End If
                Filters.LoadLastUsedValues()

                Calc.InitLocalReport(Rep, Filters.GroupByTerm)
                Calc.Calc(Filters)

                ' Scrive su disco il file della stampa
                FName = GetFilename(Path, Nothing, GroupCode, RefDate, SStr)
                FS = New IO.FileStream(FName, IO.FileMode.Create, IO.FileAccess.Write)
                ' FileMode.Create replaces an existing file of the same name.
                OutStream = Rep.Render(FStr)
                FS.Write(OutStream, 0, OutStream.Length)
                FS.Flush()
                FS.Close()
            Else
                '#######################################################################
                '# Itera su ogni utente e crea una stampa per ogni utente selezionato
                '#######################################################################
                Users = DB.GetAllUsers().GetActiveUsers()

                ' Progress counts all active users, including those later filtered out by group.
                If WaitDlg IsNot Nothing Then WaitDlg.ProgressMax = Users.Count

                For Each User As DBUserInfo In Users
                    If WaitDlg IsNot Nothing Then
                        ' Cancelling is only possible with a dialog; it becomes
                        ' OperationCanceledException, handled separately below.
                        If WaitDlg.Cancelled Then Throw New OperationCanceledException()

                        WaitDlg.Status = String.Format(My.Resources.Lang.TimeCardGeneratingDialog_Status, UserCounter + 1, Users.Count)
                        WaitDlg.ProgressIncrease()
                        UserCounter += 1
                    End If

                    ' Filtra per il group code corrente
                    If (GroupCode & "").Length <= 0 OrElse (User.Group IsNot Nothing AndAlso User.Group.Code = GroupCode) Then
                        ' Cambia il nome per l'utente corrente
                        FName = GetFilename(Path, User, Nothing, RefDate, SStr)

                        ' Imposta il filtro per l'utente corrente
                        Filters = TimeCardCalc.SelectionInfo.CreateForSingleUser(User.ID, RefDate)
                        Filters.LoadLastUsedValues()

                        Calc.InitLocalReport(Rep, Filters.GroupByTerm)
                        ' A file is written only when Calc returns True for that user.
                        If Calc.Calc(Filters) Then
                            ' Ha calcolato la timecard; crea il file nella cartella di destinazione
                            FS = New IO.FileStream(FName, IO.FileMode.Create, IO.FileAccess.Write)
                            OutStream = Rep.Render(FStr)
                            FS.Write(OutStream, 0, OutStream.Length)
                            FS.Flush()
                            FS.Close()
                            FS.Dispose()
                            FS = Nothing
                        End If

                    End If
                Next
            End If

            If WaitDlg IsNot Nothing Then
                WaitDlg.ProgressEnd()
            End If
            Return True

        Catch ex As OperationCanceledException
            ' A cancel is also reported through ElabEx and returns False.
            ElabEx(ex, My.Resources.Lang.CancelledOperationByUser)
            Return False
        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorGeneratingTimeCards)
            Return False
        Finally
            ' Disposes a stream left open by an exception, and the one-file stream, which was
            ' closed but not disposed.
            If FS IsNot Nothing Then FS.Dispose()
            If WaitDlg IsNot Nothing Then WaitDlg.Dispose()
        End Try
    End Function

End Module
