' Presents the application's settings panel: it loads current values from the shared Config object
' and the registry into its controls, writes most edits straight back as they happen, and applies
' the database location and first-time shift identification only when the panel closes. A Loading
' flag, set during ConfigPanel_Load, stops the change handlers from writing back the values that
' Load itself assigns. Load also records the database filename and the shift-identification flag
' as they were on opening, and the Closing handler compares them with the current values to decide
' whether to move the database file and whether to run the first shift processing.
Imports ZENMEFEN.EventArguments
Imports ZENMEFEN.ZLib
Imports ZENMEFEN.WinForms

Public Class ConfigPanel

    ''' <summary>
    ''' Database filename in use when the panel loaded; Closing compares it with the current
    ''' radio-button and textbox choice to detect a change of location.
    ''' </summary>
    Private PreviousDBFilename As String
    ''' <summary>
    ''' Config.ShiftIdentify as it was on load, so Closing can tell that identification was switched
    ''' on during this session rather than already active.
    ''' </summary>
    Private PreviousShiftIdentify As Boolean
    ''' <summary>
    ''' Starts True so the change handlers fired while ConfigPanel_Load fills the controls skip
    ''' writing to Config; Load's Finally sets it False.
    ''' </summary>
    Private Loading As Boolean = True

    ''' <summary>
    ''' The database location is applied only here, not as it is edited. The target is the default
    ''' filename when Local is chosen, otherwise the textbox text. For example, if the old file is
    ''' a.db and Network points at a missing b.db, the user is asked, a.db is copied to b.db and
    ''' then renamed to a.db.moved. Cancelling that prompt sets e.Cancel and returns early.
    ''' </summary>
    Private Sub ConfigPanel_Closing(ByVal e As CancellableEventArgs) Handles Me.Closing
        Dim CurDBFilename As String
        If LocalPCRadioButton.Checked Then
            CurDBFilename = GetDefaultDBFilename()
        Else
            CurDBFilename = DBFilePathTextBox.Text
        End If

        'VERIFICO SE IL FILEANME CONFIGURATO DEL DB E' CAMBIATO , IN QUESTO CASO SPOSTO IL FILE DEL DB NELLA LOCAZIONE SELEXIONATA
        If PreviousDBFilename <> CurDBFilename Then
            ' Any exception during the move or upgrade is reported through ElabEx. The Finally
            ' block still reloads terms and refreshes the main form, including after the early
            ' Return when the move is declined.
            Try
                Dim oFI As New IO.FileInfo(CurDBFilename)
                Dim oPrevFI As New IO.FileInfo(PreviousDBFilename)

                'FORZO LA CHIUSURA DELLA CONNESSIONE AL DB SE APERTA PER POTER COPIARE IL FILE
                DM.CloseAndDispose()
                'FORZO EVENTUALI CONNESSIONI
                SQLite.SQLiteConnection.ClearAllPools()
                ' After the connection is disposed and the SQLite pools are cleared, forcing a
                ' collection and waiting for finalizers lets any leftover connection objects
                ' release their handle on the file before it is copied and renamed.
                GC.Collect()
                GC.WaitForPendingFinalizers()

                ' A copy is offered only when the new path has no file and the old one does. If a
                ' file already exists at the new path, it is used as it is, with nothing copied.
                ' If neither exists, only the configuration is switched.
                If Not oFI.Exists AndAlso oPrevFI.Exists Then
                    If MessageBox.Show(String.Format(My.Resources.Lang.InexistantDBMoveConfirm_TextFormat, CurDBFilename), My.Resources.Lang.InexistantDBMoveConfirm_Title, MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.OK Then
                        ' A .moved file left by an earlier relocation would make the MoveTo below
                        ' fail, so it is deleted first.
                        If IO.File.Exists(PreviousDBFilename & ".moved") Then
                            'ELIMINO IL FILE CON ESTENSIONE .MOVED (CHE PROBABILMENTE E' STATO GIA' SPOSTATO IN PASSATO)
                            IO.File.Delete(PreviousDBFilename & ".moved")
                        End If
                        ' The copy is made before the rename, so if copying throws, the original
                        ' file stays at its old path under its old name.
                        oPrevFI.CopyTo(CurDBFilename)
                        oPrevFI.MoveTo(PreviousDBFilename & ".moved")
                    Else
                        'IL DB NON SARA' SPOSTATO E RESTO QUINDI CON IL PREVIOUSPATH TERMS...
                        e.Cancel = True
                        ' The configured filename stays unchanged. The shift-identification prompt
                        ' and the final panel refresh below are skipped, because Return leaves the
                        ' whole handler once Finally has run.
                        Return
                    End If
                ElseIf oFI.Exists AndAlso oPrevFI.Exists Then
                    If oFI.LastWriteTimeUtc < oPrevFI.LastWriteTimeUtc Then
                    End If
                End If

                'AGGIORNO LA CONFIGURAZIONE (LA NUOVA DBDIRECTORY VERRA' ASSEGNATA DA CONFIG GETTER/SETTER)
                ConfiguredDBFilename = CurDBFilename

                ' Called only after the new filename has been stored. If it throws, the Catch
                ' reports the error while the configuration already points at the new file.
                UpgradeDB() 'UPGRADO IL DB SE NECESSARIO
            Catch ex As Exception
                ElabEx(ex, My.Resources.Lang.ErrorMovingDB)
            Finally
                ' The panel's parent form is expected to be a MainForm, because its refresh
                ' methods are called next.
                Dim MF As MainForm = ParentForm
                'RICARICO I DATI DELLE TABELLE IN MEMORIA PER PORTARLI SUL NUOVO DB
                'RICARICO LE IMPOSTAZIONI DELLE TABELLE NEL NUOVO DB E NELLA MAINFORM

                LoadTerms()
                ' Terms are reloaded first, so the term list and batches shown by the main form
                ' come from whichever database is now configured.
                MF.RefreshTermList(True)

                MF.RefreshBatches()
            End Try
        End If

        'ATTIVO I TURNI IN SOFTWARE , CHIEDENDO UNA ESECUZIONE DI PRIM'AVVIO
        If Not PreviousShiftIdentify AndAlso Config.ShiftIdentify Then
            ' The prompt appears only when the flag went from off at load to on now. Declining it,
            ' or cancelling the processing dialog, sets Config.ShiftIdentify back to False and
            ' tells the user that automatic identification was turned off.
            If Windows.Forms.MessageBox.Show(MainFrm, My.Resources.Lang.FirstShiftIdentificationConfirm_Text, My.Resources.Lang.FirstShiftIdentificationConfirm_Title, MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.OK Then
                ' Built with True here, whereas ShiftElabButton_Click uses the parameterless
                ' constructor.
                Using ShiftElab As New ShiftElabDialog(True)
                    If ShiftElab.ShowDialog(MainFrm) <> DialogResult.OK Then
                        'SE ANNULLA SHIFT ELAB , DISATTIVO GLI IDENT
                        Config.ShiftIdentify = False
                        MessageBox.Show(MainFrm, My.Resources.Lang.AutomaticShiftIdentificationDeactivated_Text, My.Resources.Lang.AutomaticShiftIdentificationDeactivated_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End Using
            Else
                'SE IL MESSAGGIO DI CONFERMA E' STATO ANNULLATO , DISATTIVO AUTOMATICAMENTE gli IDENT
                Config.ShiftIdentify = False
                MessageBox.Show(MainFrm, My.Resources.Lang.AutomaticShiftIdentificationDeactivated_Text, My.Resources.Lang.AutomaticShiftIdentificationDeactivated_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If

        ' Reached on every close except when the database move was declined.
        MainFrm.RefreshDefaultPanelInfo(False)
    End Sub

    ''' <summary>
    ''' Fills every control from Config, the registry and the terminal list while Loading is True.
    ''' If any step throws, the remaining controls are not filled, but Finally still clears Loading
    ''' so that later edits are saved.
    ''' </summary>
    Private Sub ConfigPanel_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Try
            RegisterContainerControl(Me)
            RegisterControl(ArchivePathBrowseButton, My.Resources.OpenFolder32)
            RegisterControl(DBFilePathBrowseButton, My.Resources.OpenFolder32)
            ResizeComponents(FindForm())
            With LanguageComboBox
                'CARICO L'ELENCO DELLE LINGUE DISPONIBILI
                .Items.Add(New IDText(Of String)("auto", "Auto"))
                .Items.Add(New IDText(Of String)("it", "Italiano"))
                .Items.Add(New IDText(Of String)("en", "English"))
            End With
            ' The stored language falls back to "auto" when the registry has no value. Its ID is
            ' matched against the three items added above, and -1 is passed for the case where no
            ' item matches.
            LanguageComboBox.SelectedIndex = IDText(Of String).FindIndexByID(LanguageComboBox, CStr(MyRegKey.GetValue("Language", "auto")), -1)

            ' RestartRequired is set by the language handler and is read here, so the warning
            ' reappears whenever the panel is reopened.
            RestartRequiredLabel.Visible = RestartRequired

            EnableDHCPCheckBox.Checked = Config.EnableDHCP
            AutoDetectCheckBox.Checked = Config.AutoDetectAtStart
            AutoSyncCheckBox.Checked = Config.AutoSync
            PenDriveAutoDetectCheckBox.Checked = Config.AutoDetectPenDrive
            AutoExportCheckBox.Checked = Config.AutoExport
            ArchivePathTextBox.Text = Config.DocumentsFolderPath
            AutoArchiveCheckBox.Checked = Config.AutoArchive
            ' Assigning a NumericUpDown Value outside its Minimum..Maximum range throws
            ' ArgumentOutOfRangeException. That would end loading early through the Catch below.
            AutoArchiveMonthsNumericUpDown.Value = Config.AutoArchiveMonths
            AutoBackupCheckBox.Checked = Config.AutoBackup
            AutoRefreshTermInfoCheckBox.Checked = Config.AutoRefreshTermInfo
            ShowDownloadExceptionsCheckBox.Checked = Config.ShowDownloadExceptions
            CheckUpdatesAtStartupCheckBox.Checked = Config.CheckUpdatesAtStartup

            ShowWorkcodeTimbsCheckBox.Checked = Config.ShowWorkcodeTimbs

            'IL LABEL E LA CHECKBOX RELATIVI ALLA VERIFICA AUTOMATICA DEI NUOVI AGGIORNAMENTI VENGONO MOSTRATI SOLO SE IL FLAG NEI CUSTOM SETTINGS E' IMPOSTATO A TRUE
            CheckUpdatesAtStartupCheckBox.Visible = Custom.EnableAutoupdate
            CheckUpdatesAtStartupLabel.Visible = Custom.EnableAutoupdate

            'DB FILE PATH E OPZIONE PER UTILIZZARE DB FILE IN RETE 
            PreviousDBFilename = ConfiguredDBFilename

            ' Any filename other than the default counts as a network location, and the path is
            ' shown in the textbox. Otherwise Local is selected and the textbox keeps whatever
            ' text it already had.
            If ConfiguredDBFilename <> GetDefaultDBFilename() Then
                NetworkPCRadioButton.Checked = True
                DBFilePathTextBox.Text = ConfiguredDBFilename
            Else
                LocalPCRadioButton.Checked = True
            End If

            ShiftIdentifyCheckBox.Checked = Config.ShiftIdentify
            ShiftIdentifyCheckBox_CheckedChanged(Nothing, EventArgs.Empty) ' no CheckedChanged when the value equals the designer's
            ShiftMaxWorkNumericUpDown.Value = Config.ShiftMaxWorkHours
            ' Taken after the checkbox is filled but before any user edit, so Closing sees the
            ' value as it was when the panel opened.
            PreviousShiftIdentify = Config.ShiftIdentify

            ShowAdvancedControlsCheckBox.Checked = Config.ShowAdvancedControls
            ShowAdvancedControlsCheckBox_CheckedChanged(Nothing, EventArgs.Empty) ' no CheckedChanged when the value equals the designer's

            ' Only the time part matters. Adding the stored TimeSpan to today's date, for example
            ' 02:30, gives today at 02:30, and the ValueChanged handler reads back only TimeOfDay.
            VirtualMidnightTimeDateTimePicker.Value = Now.Date.Add(Config.VirtualMidnightTime)

            AllowOrphanTimbsCheckBox.Checked = Config.AllowOrphanTimbs

            CheckAndSetInstallationIDCheckBox.Checked = Config.CheckAndSetInstallationID

            ' The retry button is shown only if some non-push device holds PhysicalAddress.None as
            ' its MAC address. A MAC of Nothing does not count, and the search stops at the first
            ' match.
            For Each DevTerm As ZTerm In Terms.GetNonPushDevices
                If DevTerm.Info.MACAddress IsNot Nothing AndAlso DevTerm.Info.MACAddress.Equals(Net.NetworkInformation.PhysicalAddress.None) Then
                    TryToDetectMACAddressAgainButton.Visible = True
                    Exit For
                End If
            Next

        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorLoadingConfiguration)
        Finally
            Loading = False
        End Try
    End Sub

    ''' <summary>
    ''' Like most handlers below, this one writes the setting to Config as soon as the box changes,
    ''' but not while Load is filling the controls.
    ''' </summary>
    Private Sub AutoDetectCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoDetectCheckBox.CheckedChanged
        If Not Loading Then
            Config.AutoDetectAtStart = AutoDetectCheckBox.Checked
        End If
    End Sub

    Private Sub AutoSyncCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoSyncCheckBox.CheckedChanged
        If Not Loading Then
            Config.AutoSync = AutoSyncCheckBox.Checked
        End If
    End Sub

    Private Sub AutoExportCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoExportCheckBox.CheckedChanged
        If Not Loading Then
            Config.AutoExport = AutoExportCheckBox.Checked
        End If
    End Sub

    Private Sub ArchiveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArchiveButton.Click
        Using ArchDlg As New ArchiviazioneDialog
            ArchDlg.ShowDialog(MainFrm)
        End Using
    End Sub

    Private Sub DataPathLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles DataPathLinkLabel.LinkClicked
        Try
            ' Process.Start on a directory path opens that folder in the shell. The folder is
            ' taken from the configured database filename, not from any unsaved path in the
            ' textbox.
            Process.Start(IO.Path.GetDirectoryName(ConfiguredDBFilename))
        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorOpeningDatabaseAndLogFolder)
        End Try
    End Sub

    Private Sub ArchivePathLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles ArchivePathLinkLabel.LinkClicked
        Try
            Process.Start(Config.DocumentsFolderPath)
        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorOpeningHistoricArchivesAndBackupsFolder)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike most settings, this one has no Loading check. It is saved only when the folder dialog
    ''' returns OK.
    ''' </summary>
    Private Sub ArchivePathBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArchivePathBrowseButton.Click
        'Ritorno il path della directory documenti
        If ArchiveFolderBrowserDialog.ShowDialog() = DialogResult.OK Then
            ArchivePathTextBox.Text = ArchiveFolderBrowserDialog.SelectedPath()
            Config.DocumentsFolderPath = ArchivePathTextBox.Text
        End If
    End Sub

    Private Sub AutoArchiveCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoArchiveCheckBox.CheckedChanged
        ' The dependent panel is enabled or disabled even during loading, so its initial state
        ' matches the stored setting.
        AutoArchivePanel.Enabled = AutoArchiveCheckBox.Checked
        If Not Loading Then
            Config.AutoArchive = AutoArchiveCheckBox.Checked
        End If
    End Sub

    Private Sub AutoArchiveMonthsNumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoArchiveMonthsNumericUpDown.ValueChanged
        If Not Loading Then
            Config.AutoArchiveMonths = AutoArchiveMonthsNumericUpDown.Value
        End If
    End Sub

    Private Sub AutoBackupCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoBackupCheckBox.CheckedChanged
        If Not Loading Then
            Config.AutoBackup = AutoBackupCheckBox.Checked
        End If
    End Sub

    Private Sub AutoRefreshTermInfoCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoRefreshTermInfoCheckBox.CheckedChanged
        If Not Loading Then
            Config.AutoRefreshTermInfo = AutoRefreshTermInfoCheckBox.Checked
        End If
    End Sub

    Private Sub ShowDownloadExceptionsCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowDownloadExceptionsCheckBox.CheckedChanged
        If Not Loading Then
            Config.ShowDownloadExceptions = ShowDownloadExceptionsCheckBox.Checked
        End If
    End Sub

    Private Sub CompactDBButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompactDBButton.Click
        If MessageBox.Show(My.Resources.Lang.DBCompactConfirm_Text, My.Resources.Lang.DBCompactConfirm_Title, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then
            ' The compaction runs only after the user confirms, and it receives
            ' StartParams.AutoClose.
            SecureCompactDB(StartParams.AutoClose)
        End If
    End Sub

    Private Sub PenDriveAutoDetectCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PenDriveAutoDetectCheckBox.CheckedChanged
        If Not Loading Then
            ' True when the stored setting differs from the box, meaning the drive monitor may
            ' need to be started or stopped. When it is False, nothing else happens.
            Dim OldValue As Boolean = Config.AutoDetectPenDrive <> PenDriveAutoDetectCheckBox.Checked
            Config.AutoDetectPenDrive = PenDriveAutoDetectCheckBox.Checked

            If OldValue Then
                If Config.AutoDetectPenDrive Then
                    If MainForm.DrvMonitor Is Nothing OrElse Not MainForm.DrvMonitor.Active Then
                        'AVVIO IL DRIVE MEDIA MONITOR
                        If MainFrm.DrvMonitor Is Nothing Then MainFrm.DrvMonitor = New DrivesMonitor(MainFrm)

                        ' The monitor is created on demand, then activated if it is not already
                        ' running. If it is already active, the handler simply exits.
                        If Not MainFrm.DrvMonitor.Active Then
                            MainFrm.DrvMonitor.Active = True
                        Else
                            Exit Sub
                        End If
                    End If
                ElseIf MainForm.DrvMonitor IsNot Nothing AndAlso MainForm.DrvMonitor.Active Then
                    'TERMINO IL MONITOR
                    MainFrm.DrvMonitor.Active = False
                End If
            End If
        End If
    End Sub

    Private Sub CheckUpdatesAtStartupCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckUpdatesAtStartupCheckBox.CheckedChanged
        If Not Loading Then
            Config.CheckUpdatesAtStartup = CheckUpdatesAtStartupCheckBox.Checked
        End If
    End Sub

    Private Sub RecoverSecurityTimbsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecoverSecurityTimbsButton.Click
        Try
            Using Recover As New TimbsRecoverDialog
                Recover.ShowDialog(ParentForm)
            End Using
        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorRecoveringPunches)
        End Try
    End Sub

    Private Sub AssociaTimbratureButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssociaTimbratureButton.Click
        Try
            Using ReAssoc As New TimbsReassocDialog
                ReAssoc.ShowDialog(ParentForm)
            End Using
        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorAssociatingPunches)
        End Try
    End Sub

    Private Sub ShowWorkcodeTimbsCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowWorkcodeTimbsCheckBox.CheckedChanged
        If Not Loading Then
            Config.ShowWorkcodeTimbs = ShowWorkcodeTimbsCheckBox.Checked
        End If
    End Sub

    ''' <summary>
    ''' The two radio buttons act as a pair. Each handler acts only for the button that became
    ''' checked, so Network enables the path controls and Local disables them.
    ''' </summary>
    Private Sub NetworkRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NetworkPCRadioButton.CheckedChanged
        If NetworkPCRadioButton.Checked Then
            DBFilePathTextBox.Enabled = True
            DBFilePathBrowseButton.Enabled = True
        End If
    End Sub

    Private Sub LocalPCRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LocalPCRadioButton.CheckedChanged
        If LocalPCRadioButton.Checked Then
            DBFilePathTextBox.Enabled = False
            DBFilePathBrowseButton.Enabled = False
        End If
    End Sub

    Private Sub DBFilePathBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DBFilePathBrowseButton.Click
        ' Ignored while loading. The chosen file only fills the textbox, and it is applied when
        ' the panel closes.
        If Not Loading Then
            If DBOpenFileDialog.ShowDialog = DialogResult.OK Then
                DBFilePathTextBox.Text = DBOpenFileDialog.FileName
            End If
        End If
    End Sub

    ''' <summary>
    ''' The parameters group follows the checkbox even during loading. That is why Load calls this
    ''' handler directly after setting the initial value.
    ''' </summary>
    Private Sub ShiftIdentifyCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShiftIdentifyCheckBox.CheckedChanged
        ShiftParamsGroupBox.Enabled = ShiftIdentifyCheckBox.Checked
        If Not Loading Then
            Config.ShiftIdentify = ShiftIdentifyCheckBox.Checked
        End If
    End Sub

    Private Sub ShiftMaxWorkNumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShiftMaxWorkNumericUpDown.ValueChanged
        If Not Loading Then
            Config.ShiftMaxWorkHours = ShiftMaxWorkNumericUpDown.Value
        End If
    End Sub

    Private Sub ShiftElabButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShiftElabButton.Click
        Using ShiftElab As New ShiftElabDialog
            ShiftElab.ShowDialog(MainFrm)
        End Using
    End Sub

    Private Sub LanguageComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LanguageComboBox.SelectedIndexChanged
        If Not Loading Then
            ' The language is stored in the registry rather than in Config, and it is marked as
            ' needing a restart; the label reflects that at once.
            MyRegKey.SetValue("Language", IDText(Of String).GetSelectedID(LanguageComboBox, "auto"))
            RestartRequired = True
            RestartRequiredLabel.Visible = RestartRequired
        End If
    End Sub

    Private Sub EnableDHCPCheckBox_CheckedChanged_1(sender As Object, e As EventArgs) Handles EnableDHCPCheckBox.CheckedChanged
        If Not Loading Then
            Config.EnableDHCP = EnableDHCPCheckBox.Checked
        End If
    End Sub

    Private Sub TryToDetectMACAddressAgainButton_Click(sender As Object, e As EventArgs) Handles TryToDetectMACAddressAgainButton.Click
        ' The count returned is shown to the user. The button is then disabled, so it can run only
        ' once per panel load.
        Dim Result As Integer = ResetNullMACAddresses()
        MessageBox.Show(Me, String.Format(My.Resources.Lang.MACAddressNulledResultMessage, Result), My.Resources.Lang.CompletedOperation, MessageBoxButtons.OK, MessageBoxIcon.Information)
        TryToDetectMACAddressAgainButton.Enabled = False
    End Sub

    ''' <summary>
    ''' Visibility is updated even during loading. ApplyConfig on the main form runs only for user
    ''' changes, after the new value is stored.
    ''' </summary>
    Private Sub ShowAdvancedControlsCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ShowAdvancedControlsCheckBox.CheckedChanged
        'DECIDO SE NASCONDERE QUALCHE GRUPPO CONTROLLI A SECONDA VERSIONE MODO AVANZATO
        ShiftExportTableLayoutPanel.Visible = ShowAdvancedControlsCheckBox.Checked
        CheckAndSetInstallationIDCheckBox.Visible = ShowAdvancedControlsCheckBox.Checked
        CheckAndSetInstallationIDLabel.Visible = ShowAdvancedControlsCheckBox.Checked
        If Not Loading Then
            Config.ShowAdvancedControls = ShowAdvancedControlsCheckBox.Checked
            'NASCONDO I TAB CHE NON SONO AVANZATI , OVVERO IL TAB SHIFT
            MainFrm.ApplyConfig()
        End If
    End Sub

    Private Sub VirtualMidnightTimeDateTimePicker_ValueChanged(sender As Object, e As EventArgs) Handles VirtualMidnightTimeDateTimePicker.ValueChanged
        If Not Loading Then
            ' The date part of the picker is discarded, and only the time of day is saved.
            Config.VirtualMidnightTime = VirtualMidnightTimeDateTimePicker.Value.TimeOfDay
        End If
    End Sub

    Private Sub AllowOrphanTimbsCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles AllowOrphanTimbsCheckBox.CheckedChanged
        If Not Loading Then
            Config.AllowOrphanTimbs = AllowOrphanTimbsCheckBox.Checked
        End If
    End Sub

    Private Sub CheckAndSetInstallationIDCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles CheckAndSetInstallationIDCheckBox.CheckedChanged
        If Not Loading Then
            Config.CheckAndSetInstallationID = CheckAndSetInstallationIDCheckBox.Checked
        End If
    End Sub
End Class
