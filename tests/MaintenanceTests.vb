Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports ZENMEFEN.PELLERIACom

''' <summary>Settings, database move/compact, archive, backup, punch recovery and shift jobs (ConfigPanel and its dialogs)</summary>
Public Class MaintenanceTests
    Implements IDisposable

    Private ReadOnly Folder As String = TestEnv.NewFolder()
    Private ReadOnly Docs As String = TestEnv.NewFolder()
    Private Main As MainForm

    ''' <summary>The program's settings (the name alone reaches the library's Config class)</summary>
    Private Shared ReadOnly Property Config As ConfigInfo
        Get
            Return MainModule.Config
        End Get
    End Property

    Public Sub New()
        Assert.True(TestEnv.StartProgram(Folder))
        Config.AutoDetectAtStart = False
        Config.AutoDetectPenDrive = False
        Config.DocumentsFolderPath = Docs
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Main IsNot Nothing Then Main.Dispose()
        MainFrm = Nothing
    End Sub

    ''' <summary>Runs Action; each modal window gets the next of Replies (then OK), except the automatic shift run</summary>
    Private Shared Sub Answer(ByVal Action As Action, ByVal ParamArray Replies As DialogResult())
        Dim Seen As New HashSet(Of Form), N As Integer = 0
        Using T As New Timer With {.Interval = 200}
            AddHandler T.Tick, Sub()
                                   For Each F As Form In Application.OpenForms.Cast(Of Form).ToList
                                       If F.Modal AndAlso Not TypeOf F Is ShiftElabDialog AndAlso Seen.Add(F) Then
                                           If F.GetType.DeclaringType Is GetType(CommonDialog) Then ' Mono's folder dialog takes OK from its own button only
                                               F.AcceptButton.PerformClick()
                                           Else
                                               F.DialogResult = If(N < Replies.Length, Replies(N), DialogResult.OK) : N += 1
                                           End If
                                       End If
                                   Next
                               End Sub
            T.Start()
            Action()
        End Using
    End Sub

    ''' <summary>Pumps the window messages until Done (30 s at most)</summary>
    Private Shared Sub WaitFor(ByVal Done As Func(Of Boolean))
        Dim SW As Stopwatch = Stopwatch.StartNew
        Do Until Done() OrElse SW.Elapsed.TotalSeconds > 30
            Application.DoEvents() : Threading.Thread.Sleep(20)
        Loop
        Assert.True(Done())
    End Sub

    Private Function OpenConfigPanel() As ConfigPanel
        Main = TestEnv.NewMainForm()
        Answer(Sub() Main.Show())
        Dim P As New ConfigPanel
        Assert.True(Main.SetPanel(P, False))
        Return P
    End Function

    Private Shared Function AddUser(ByVal Code As String) As Integer
        Return CInt(DM.ExecuteScalar("INSERT INTO Users (Code, Name) VALUES ('" & Code & "', 'N'); SELECT last_insert_rowid()"))
    End Function

    Private Shared Sub Punch(ByVal User As Integer, ByVal At As Date, Optional ByVal WorkCode As UInteger = 0)
        DB.InsertTimb(5, At, User, Nothing, 1, ZENMEFEN.ZLib.AttendanceType.Fingerprint, WorkCode, 1, TimbDirectionEnum.NotSet, Nothing)
    End Sub

    Private Shared Function Count(ByVal SQL As String) As Long
        Return CLng(DM.ExecuteScalar("SELECT COUNT(*) FROM " & SQL))
    End Function

#Region "Settings, database move and compaction"

    <Fact>
    Public Sub Settings_EveryOptionIsSavedOnChangeAndReadBackAtTheNextStart()
        Dim Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentUICulture
        Dim Language As Object = MyRegKey.GetValue("Language")
        Try
            Dim P As ConfigPanel = OpenConfigPanel()
            P.ConfigTabs.SelectedTab = P.TermsTabPage ' at load: advanced controls hidden, shift parameters off, as the options are
            Assert.Equal({False, False}, {P.CheckAndSetInstallationIDCheckBox.Visible, P.ShiftParamsGroupBox.Enabled})
            Dim Boxes As CheckBox() = {P.EnableDHCPCheckBox, P.AutoDetectCheckBox, P.AutoSyncCheckBox, P.AutoExportCheckBox, P.AutoArchiveCheckBox,
                                       P.AutoBackupCheckBox, P.AutoRefreshTermInfoCheckBox, P.ShowDownloadExceptionsCheckBox, P.CheckUpdatesAtStartupCheckBox,
                                       P.ShowWorkcodeTimbsCheckBox, P.ShowAdvancedControlsCheckBox, P.AllowOrphanTimbsCheckBox, P.CheckAndSetInstallationIDCheckBox,
                                       P.ShiftIdentifyCheckBox, P.PenDriveAutoDetectCheckBox}
            Dim Expected As Boolean() = Boxes.Select(Function(B) Not B.Checked).ToArray
            For Each B As CheckBox In Boxes : B.Checked = Not B.Checked : Next
            P.AutoArchiveMonthsNumericUpDown.Value = 7
            P.ShiftMaxWorkNumericUpDown.Value = 9.5D
            P.VirtualMidnightTimeDateTimePicker.Value = Today.AddHours(4.5)
            P.LanguageComboBox.SelectedIndex = 1
            Dim NewDocs As String = TestEnv.NewFolder()
            P.ArchiveFolderBrowserDialog.SelectedPath = NewDocs
            P.ConfigTabs.SelectedTab = P.DBTabPage
            Answer(Sub() P.ArchivePathBrowseButton.PerformClick())
            ' shift identification enabled for the first time: the full run is confirmed at the close
            Answer(Sub() Assert.True(Main.ClosePanel()))

            Assert.True(TestEnv.StartProgram(Folder))
            Assert.Equal(Expected, {Config.EnableDHCP, Config.AutoDetectAtStart, Config.AutoSync, Config.AutoExport, Config.AutoArchive,
                                    Config.AutoBackup, Config.AutoRefreshTermInfo, Config.ShowDownloadExceptions, Config.CheckUpdatesAtStartup,
                                    Config.ShowWorkcodeTimbs, Config.ShowAdvancedControls, Config.AllowOrphanTimbs, Config.CheckAndSetInstallationID,
                                    Config.ShiftIdentify, Config.AutoDetectPenDrive})
            Assert.Equal(7, Config.AutoArchiveMonths)
            Assert.Equal(9.5D, Config.ShiftMaxWorkHours)
            Assert.Equal(New TimeSpan(4, 30, 0), Config.VirtualMidnightTime)
            Assert.Equal(NewDocs, Config.DocumentsFolderPath)
            Assert.Equal("it", CStr(MyRegKey.GetValue("Language")))
            Assert.Equal("it", Threading.Thread.CurrentThread.CurrentUICulture.Name)
        Finally
            If Language Is Nothing Then MyRegKey.DeleteValue("Language", False) Else MyRegKey.SetValue("Language", Language)
            Threading.Thread.CurrentThread.CurrentUICulture = Culture
        End Try
    End Sub

    <Fact>
    Public Sub MoveDB_CopiesToTheNewPathKeepsTheOldAsMovedAndReloadsTerminals()
        Dim Old As String = ConfiguredDBFilename
        Dim NewFile As String = Path.Combine(TestEnv.NewFolder(), "moved.s3db")
        DM.Execute("INSERT INTO Devices (URI, Name, Code, Active) VALUES ('UDP://127.0.5.9:4370', 'T9', '9', 1)")
        Dim Saved As Object = MyRegKey.GetValue("DBPath")
        Try
            Dim P As ConfigPanel = OpenConfigPanel()
            P.NetworkPCRadioButton.Checked = True
            P.DBFilePathTextBox.Text = NewFile
            Terms.Devices.Clear()
            Answer(Sub() Assert.True(Main.ClosePanel()))
            Assert.Equal(NewFile, CStr(MyRegKey.GetValue("DBPath")))
            Assert.True(File.Exists(Old & ".moved"))
            Assert.False(File.Exists(Old))
            Assert.Equal(NewFile, ConfiguredDBFilename)
            Assert.Equal(1L, Count("Devices WHERE Name = 'T9'"))
            Assert.Equal(1, Terms.Devices.Count)
        Finally
            If Saved Is Nothing Then MyRegKey.DeleteValue("DBPath", False) Else MyRegKey.SetValue("DBPath", Saved)
        End Try
    End Sub

    <Fact>
    Public Sub CompactDB_VacuumsThroughACopyAndIsRefusedWhileACopyIsLeftOver()
        Dim DbFile As String = ConfiguredDBFilename
        DM.Execute("WITH RECURSIVE N(I) AS (SELECT 1 UNION ALL SELECT I + 1 FROM N WHERE I < 5000) " &
                   "INSERT INTO Timbs (Device, DateTime, User, ReceiveDate) SELECT 1, datetime('2020-01-01', '+' || I || ' minutes'), 1, datetime('now') FROM N")
        DM.Execute("DELETE FROM Timbs")
        DM.CloseConnection()
        Dim Before As Long = New FileInfo(DbFile).Length
        File.WriteAllText(DbFile & ".backup", "left over")
        Assert.False(DB.SecureCompactDB(True))
        Assert.Equal(Before, New FileInfo(DbFile).Length)
        File.Delete(DbFile & ".backup")
        Assert.True(DB.SecureCompactDB(True))
        Assert.True(New FileInfo(DbFile).Length < Before)
        Assert.False(File.Exists(DbFile & ".backup"))
    End Sub

#End Region

#Region "Archive and backup"

    ''' <summary>Every punch and edit of the database, as the archive keeps them (IDs, receive date, export flag and shift data are not kept)</summary>
    Private Shared Function Rows() As String()
        Dim DT As DataTable = DM.GetDataTable("SELECT T.Device, T.DateTime, T.User, T.UserCode, T.FunctionKey, T.Source, T.WorkCode, T.DownloadBatch, E.Operation, E.DateTime, E.User, E.EditDateTime, E.Device " &
                                              "FROM Timbs T LEFT JOIN TimbEdits E ON E.OriginalID = T.ID UNION ALL " &
                                              "SELECT NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, Operation, DateTime, User, EditDateTime, Device FROM TimbEdits WHERE OriginalID = 0 ORDER BY 2, 10")
        DM.CloseConnection()
        Return DT.Rows.Cast(Of DataRow).Select(Function(R) String.Join("|", R.ItemArray)).ToArray
    End Function

    <Fact>
    Public Sub Archive_DialogMovesAMonthToItsFileAndRestoresTheSameRows()
        Dim U As Integer = AddUser("1001")
        Dim M As New Date(2020, 1, 10)
        Punch(U, M.AddHours(8)) : Punch(U, M.AddHours(17)) : Punch(U, M.AddHours(12), 3)
        DB.InsertTimb(5, M.AddHours(9), 0, "9999", 0, ZENMEFEN.ZLib.AttendanceType.Keyboard, 0, 1, TimbDirectionEnum.NotSet, Nothing)
        Dim First As Integer = CInt(DM.ExecuteScalar("SELECT MIN(ID) FROM Timbs"))
        DB.InsertTimbEdit(First, TimbEditOperation.Change, M.AddHours(7.5), U, 1, Now, 5)
        DB.InsertTimbEdit(0, TimbEditOperation.Change, M.AddHours(13), U, 0, Now, 5)
        Punch(U, Now)
        DM.CloseConnection()
        Dim Before As String() = Rows()

        Using Dlg As New ArchiviazioneDialog
            Answer(Sub() Dlg.Show())
            Assert.Equal(1, Dlg.DBListView.Items.Count) ' the current month is never offered
            Dlg.DBListView.Items(0).Selected = True
            Answer(Sub() Dlg.DBExportButton.PerformClick())
            Dim ArchiveFile As String = Path.Combine(Docs, "2020-01I.atb")
            Assert.Equal(5 * 85L, New FileInfo(ArchiveFile).Length)
            Assert.Equal(1L, Count("Timbs"))
            Assert.Equal(0L, Count("TimbEdits"))

            Dlg.ArchiveListView.Items(0).Selected = True
            Answer(Sub() Dlg.DBImportButton.PerformClick())
            Assert.False(File.Exists(ArchiveFile))
            Assert.Equal(Before, Rows())
        End Using
    End Sub

    <Fact>
    Public Sub Archive_AutoArchiveAtStartAndTheFileGoesOnlyAfterBothConfirmations()
        Dim U As Integer = AddUser("1001")
        Punch(U, New Date(2020, 1, 10, 8, 0, 0)) : Punch(U, Today)
        Config.AutoArchive = True
        Config.AutoArchiveMonths = 1
        Assert.True(TestEnv.StartProgram(Folder))
        Dim ArchiveFile As String = Path.Combine(Docs, "2020-01I.atb")
        Assert.True(File.Exists(ArchiveFile))
        Assert.Equal(1L, Count("Timbs"))

        Using Dlg As New ArchiviazioneDialog
            Answer(Sub() Dlg.Show())
            Dlg.ArchiveListView.Items(0).Selected = True
            Answer(Sub() Dlg.EliminaToolStripMenuItem.PerformClick(), DialogResult.OK, DialogResult.No)
            Assert.True(File.Exists(ArchiveFile))
            Answer(Sub() Dlg.EliminaToolStripMenuItem.PerformClick(), DialogResult.OK, DialogResult.Yes)
            Assert.False(File.Exists(ArchiveFile))
            Assert.Equal(0, Dlg.ArchiveListView.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Backup_AtStartOncePerDayWhenAutoBackupIsSet()
        Dim Backup1 As String = Path.Combine(Docs, "db-backup-1.s3db")
        Config.AutoBackupLastDate = Date.MinValue
        Config.AutoBackup = False
        Assert.True(TestEnv.StartProgram(Folder))
        Assert.False(File.Exists(Backup1))
        Config.AutoBackup = True
        Assert.True(TestEnv.StartProgram(Folder))
        Assert.True(File.Exists(Backup1))
        Assert.Equal(Today, Config.AutoBackupLastDate)
        Assert.True(TestEnv.StartProgram(Folder))
        Assert.False(File.Exists(Path.Combine(Docs, "db-backup-2.s3db")))
    End Sub

    <Fact>
    Public Sub Backup_RotationKeepsTheTenLatest()
        For I As Integer = 1 To 10
            File.WriteAllText(Path.Combine(Docs, "db-backup-" & I & ".s3db"), CStr(I))
        Next
        Config.AutoBackupLastDate = Date.MinValue
        Assert.True(Backup.DoBackup(True))
        Assert.StartsWith("SQLite format 3", File.ReadAllText(Path.Combine(Docs, "db-backup-1.s3db")))
        For I As Integer = 2 To 10
            Assert.Equal(CStr(I - 1), File.ReadAllText(Path.Combine(Docs, "db-backup-" & I & ".s3db")))
        Next
        Assert.Equal(10, Directory.GetFiles(Docs, "db-backup-*").Length)
    End Sub

#End Region

#Region "Punch recovery"

    ''' <summary>Recovers the given batches of SecurityZTerms.txt through TimbsRecoverDialog</summary>
    Private Shared Function Recover(ByVal ParamArray Batches As Integer()) As TimbsRecoverDialog.RecoverResultInfo
        Dim Result As Object = Nothing
        Using Dlg As New TimbsRecoverDialog
            AddHandler Dlg.RecoverBackgroundWorker.RunWorkerCompleted, Sub(s, e) Result = e.Result
            Answer(Sub()
                       Dlg.Show()
                       WaitFor(Function() Dlg.BatchesListView.Items.Count > 0)
                       For Each I As Integer In Batches : Dlg.BatchesListView.Items(I).Checked = True : Next
                       Dlg.OKBtn.PerformClick()
                       WaitFor(Function() Result IsNot Nothing AndAlso Dlg.OKBtn.Enabled)
                   End Sub)
        End Using
        Assert.True(TypeOf Result Is TimbsRecoverDialog.RecoverResultInfo, TryCast(Result, String))
        Return Result
    End Function

    <Fact>
    Public Sub Recover_ReimportsADownloadedBatchOnItsTerminalIntoANewBatch()
        Dim U As Integer = AddUser("1001")
        DM.Execute("INSERT INTO Devices (ID, URI, Name, Code, Active) VALUES (5, 'UDP://127.0.5.1:4370', 'T1', '1', 1)")
        Using Term As New StandIn("127.0.5.1")
            Assert.False(TestEnv.StartProgram(Folder, Args:={"/AUTO"}))
        End Using
        Assert.Equal(4L, Count("Timbs"))
        DM.Execute("DELETE FROM Timbs")

        Dim R As TimbsRecoverDialog.RecoverResultInfo = Recover(0)
        Assert.Equal({2, 0, 2}, {R.ImportedTimbs, R.DuplicatedTimbs, R.DipNotFoundTimbs}) ' 1002 is no user here
        Dim Batch As Long = CLng(DM.ExecuteScalar("SELECT MAX(ID) FROM DownloadBatches"))
        Assert.Equal(2L, Count("Timbs WHERE Device = 5 AND User = " & U & " AND DownloadBatch = " & Batch))
        Assert.Equal(2L, CLng(DM.ExecuteScalar("SELECT TimbCount FROM DownloadBatches WHERE ID = " & Batch)))
    End Sub

    <Fact>
    Public Sub Recover_OnlyTheChosenBatchesAndDuplicatesAreCountedAndSkipped()
        AddUser("1001")
        File.WriteAllLines(Path.Combine(DataPath, "SecurityZTerms.txt"), {
            "# Ricezione terminale ""T1"", ID = 1. Data/ora: 15/01/2024 18:00:00",
            "1;1001;15/01/2024 08:00:00;0;0;Fingerprint",
            "# Ricezione terminale (USB) ""T1"", ID = 1. Data/ora: 16/01/2024 18:00:00",
            "1;1001;16/01/2024 08:00:00;0;0;Fingerprint",
            "1;1001;16/01/2024 17:00:00;1;0;4"})
        Dim R As TimbsRecoverDialog.RecoverResultInfo = Recover(1)
        Assert.Equal({2, 0, 0}, {R.ImportedTimbs, R.DuplicatedTimbs, R.DipNotFoundTimbs})
        R = Recover(0, 1)
        Assert.Equal({1, 2, 0}, {R.ImportedTimbs, R.DuplicatedTimbs, R.DipNotFoundTimbs})
        Assert.Equal(3L, Count("Timbs"))
    End Sub

#End Region

#Region "Shifts and MAC addresses"

    ''' <summary>Direction and reference day of each punch of User, in time order ("-" = none)</summary>
    Private Shared Function Shifts(ByVal User As Integer) As String
        Return String.Join(" ", DB.GetTimbs(User, Nothing, Nothing, 0, True).Select(Function(T) If(T.Direction = TimbDirectionEnum.NotSet, "-", T.Direction.ToString()(0) & T.RefDate.Value.Day)))
    End Function

    <Fact>
    Public Sub Shift_DialogRecomputesOneUserInAPeriodThenAllUsersOnAllDates()
        Dim U1 As Integer = AddUser("1"), U2 As Integer = AddUser("2")
        Dim D As New Date(2024, 3, 4)
        Punch(U1, D.AddHours(8)) : Punch(U1, D.AddHours(17))
        Punch(U2, D.AddHours(22)) : Punch(U2, D.AddDays(1).AddHours(6)) : Punch(U2, D.AddDays(2).AddHours(8))
        DM.CloseConnection()
        Using Dlg As New ShiftElabDialog
            Answer(Sub()
                       Dlg.Show()
                       Dlg.UsersComboBox.SelectedIndex = ZENMEFEN.IDText(Of Integer).FindIndexByID(Dlg.UsersComboBox, U2, -1)
                       Dlg.PeriodDatesRadioButton.Checked = True
                       Dlg.FromDateTimePicker.Value = D.AddDays(1) : Dlg.ToDateTimePicker.Value = D.AddDays(2)
                       Dlg.OKBtn.PerformClick()
                       WaitFor(Function() Dlg.OKBtn.Enabled)
                   End Sub)
            Assert.Equal("- -", Shifts(U1))
            Assert.Equal("- I5 I6", Shifts(U2))
            Answer(Sub()
                       Dlg.UsersComboBox.SelectedIndex = 0
                       Dlg.PeriodAllRadioButton.Checked = True
                       Dlg.OKBtn.PerformClick()
                       WaitFor(Function() Dlg.OKBtn.Enabled)
                   End Sub)
        End Using
        Assert.Equal("I4 O4", Shifts(U1))
        Assert.Equal("I4 O4 I6", Shifts(U2))
    End Sub

    <Fact>
    Public Sub Shift_CancelWhileTheRunIsBusyKeepsTheDialogOpenUntilTheRunEnds()
        Punch(AddUser("1"), New Date(2024, 3, 4, 8, 0, 0))
        DM.CloseConnection()
        Using Dlg As New ShiftElabDialog, T As New Timer With {.Interval = 200}
            Dim Started As Boolean = False
            ' Starts the run and cancels it at once; once the run has ended, Cancel again closes the dialog
            AddHandler T.Tick, Sub()
                                   If Not Dlg.Visible OrElse Not Dlg.OKBtn.Enabled Then Return
                                   If Not Started Then Dlg.OKBtn.PerformClick() : Started = True
                                   Dlg.CancelBtn.PerformClick()
                               End Sub
            T.Start()
            Answer(Sub() Assert.Equal(DialogResult.Cancel, Dlg.ShowDialog()))
            Assert.True(Started)
            Assert.False(Dlg.BackgroundWorker.IsBusy)
        End Using
    End Sub

    <Fact>
    Public Sub Shift_AnExitOnlyWithinTheMaximumHoursOfItsEntry()
        Dim D As New Date(2024, 3, 4)
        Dim Times As Date() = {D.AddHours(22), D.AddDays(1).AddHours(10), D.AddDays(1).AddHours(12), D.AddDays(2), D.AddDays(2).AddHours(20)}
        Dim Run = Function(MaxHours As Decimal)
                      Config.ShiftMaxWorkHours = MaxHours
                      Dim H As New ShiftElabHelper
                      Dim L As List(Of TimbInfo) = Times.Select(Function(T) New TimbInfo With {.UserID = 99, .DateTime = T}).ToList
                      L.ForEach(Sub(T) H.SetShiftInfo(T, False))
                      Return String.Join(" ", L.Select(Function(T) T.Direction.ToString()(0) & T.RefDate.Value.Day))
                  End Function
        Assert.Equal("I4 O4 I5 O5 I6", Run(12)) ' 12 h after the entry is still its exit, dated on the entry's day
        Assert.Equal("I4 I5 O5 I6 I6", Run(8))
    End Sub

    <Fact>
    Public Sub RetryMACDetection_ClearsOnlyTheUnknownMACs()
        DM.Execute("INSERT INTO Devices (URI, Name, Code, Active, MACAddress) VALUES ('UDP://127.0.5.2:4370', 'T2', '2', 1, ''), ('UDP://127.0.5.3:4370', 'T3', '3', 1, '001761000003')")
        DB.LoadTerms()
        Dim P As ConfigPanel = OpenConfigPanel()
        Assert.True(P.TryToDetectMACAddressAgainButton.Visible)
        Answer(Sub() P.TryToDetectMACAddressAgainButton.PerformClick())
        Assert.Equal(1L, Count("Devices WHERE MACAddress IS NULL"))
        Assert.Equal(1L, Count("Devices WHERE MACAddress = '001761000003'"))
    End Sub

#End Region

End Class
