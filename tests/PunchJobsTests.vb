Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports ZENMEFEN.PELLERIACom
Imports ZENMEFEN.ZLib

''' <summary>Punch jobs (download, pen-drive import, punch list, export, reassociation) against stand-ins on 127.0.2.1-50</summary>
Public Class PunchJobsTests
    Implements IDisposable

    Private ReadOnly Folder As String = TestEnv.NewFolder()
    Private ReadOnly Stands As New List(Of StandIn)
    Private Main As MainForm

    Public Sub New()
        Assert.True(TestEnv.StartProgram(Folder))
        MainModule.Config.AutoDetectAtStart = False
        MainModule.Config.AutoDetectPenDrive = False
        MainModule.Config.CheckUpdatesAtStartup = False
        MainModule.Config.AutoExport = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Main IsNot Nothing Then Main.Dispose()
        MainFrm = Nothing
        Stands.ForEach(Sub(S) S.Dispose())
    End Sub

    ''' <summary>An active Devices row (code Code, exporting to Export with Format when given), loaded as the start loads it</summary>
    Private Function Row(ByVal Address As String, Optional ByVal Code As String = "1", Optional ByVal Export As String = Nothing,
                         Optional ByVal Format As String = "{TermCode};{UserCode};{DateTime:yyyyMMddHHmm};{Function}", Optional ByVal Serial As String = Nothing) As ZTerm
        DM.Execute("INSERT INTO Devices (URI, Name, Code, Active, ExportFilename, ExportRecordFormat, SerialNumber) VALUES (@URI, @Name, @Code, 1, @File, @Format, @Serial)",
                   DM.CreateParameter("@URI", DbType.String, "UDP://" & Address & ":4370"), DM.CreateParameter("@Name", DbType.String, "T" & Code),
                   DM.CreateParameter("@Code", DbType.String, Code), DM.CreateParameter("@File", DbType.String, Export),
                   DM.CreateParameter("@Format", DbType.String, Format), DM.CreateParameter("@Serial", DbType.String, Serial))
        DB.LoadTerms()
        Return Terms.Devices.Last
    End Function

    ''' <summary>A stand-in on Address and its Devices row</summary>
    Private Function Terminal(ByVal Address As String, Optional ByVal Code As String = "1", Optional ByVal Export As String = Nothing, Optional ByVal Seed As String = Nothing) As ZTerm
        Stands.Add(New StandIn(Address, Seed, "-q"))
        Return Row(Address, Code, Export)
    End Function

    Private Shared Function AddUser(ByVal Code As String, Optional ByVal ExportCode As String = Nothing) As Integer
        Dim U As New DBUserInfo With {.Active = True, .Code = Code, .Name = "N" & Code, .Surname = "S" & Code, .ExportCode = ExportCode}
        U.Save()
        Return DB.GetAllUsers().GetByCode(Code).ID
    End Function

    ''' <summary>A pen-drive punch file ("|" stands for the tab) in a folder of its own</summary>
    Private Function AttLog(ByVal Name As String, ParamArray Lines As String()) As String
        Dim F As String = Path.Combine(Directory.CreateDirectory(Path.Combine(Folder, "usb")).FullName, Name)
        File.WriteAllLines(F, Lines.Select(Function(L) L.Replace("|", vbTab)))
        Return F
    End Function

    ''' <summary>Answers Mono's own file dialog window with FileName</summary>
    Private Shared Function FileDialogAnswer(ByVal FileName As String) As Func(Of Form, Boolean)
        Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Return Function(F)
                   Dim Owner As Reflection.FieldInfo = F.GetType.GetField("owner", Flags)
                   If Owner Is Nothing OrElse Not TypeOf Owner.GetValue(F) Is FileDialog Then Return False
                   Dim Dlg As Object = Owner.GetValue(F)
                   Dim Item = Function(Name As String) CType(GetType(FileDialog).GetField(Name, Flags).GetValue(Dlg), Control)
                   Item("fileNameComboBox").Text = FileName
                   CType(Item("openSaveButton"), Button).PerformClick()
                   Return True
               End Function
    End Function

    ''' <summary>Answer, keeping the text of each message box it is shown in Texts</summary>
    Private Shared Function Noting(ByVal Texts As List(Of String), ByVal Answer As Func(Of Form, Boolean)) As Func(Of Form, Boolean)
        Return Function(F)
                   Dim Text As Reflection.FieldInfo = F.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                   If Text IsNot Nothing Then Texts.Add(CStr(Text.GetValue(F)))
                   Return Answer(F)
               End Function
    End Function

    Private Shared Function Scalar(ByVal Sql As String) As Long
        Return CLng(DM.ExecuteScalar(Sql))
    End Function

    ''' <summary>Runs Action while every modal window is closed with OK (or given to Answer first: True = handled)</summary>
    Private Shared Sub Drive(ByVal Action As Action, Optional ByVal Answer As Func(Of Form, Boolean) = Nothing)
        Dim Busy As Boolean = False
        Using T As New Timer With {.Interval = 200}
            AddHandler T.Tick, Sub()
                                   If Busy Then Exit Sub
                                   Busy = True
                                   Try
                                       For Each F As Form In Application.OpenForms.Cast(Of Form).Where(Function(X) X.Modal).ToList
                                           If Answer Is Nothing OrElse Not Answer(F) Then F.DialogResult = DialogResult.OK
                                       Next
                                   Finally
                                       Busy = False
                                   End Try
                               End Sub
            T.Start()
            Action()
        End Using
    End Sub

    Private Sub OpenMain()
        Main = TestEnv.NewMainForm()
        Drive(Sub() Main.Show())
    End Sub

    ''' <summary>F of the stand-in on Address, over a connection of its own</summary>
    Private Shared Function OnTerm(Of R)(ByVal Address As String, ByVal F As Func(Of ZTerm, R)) As R
        Dim T As ZTerm = ZTermFactory.Create("UDP://" & Address & ":4370")
        Assert.Equal(ConnectResult.Connected, T.Connect(0))
        Try
            Return F(T)
        Finally
            T.Disconnect(False)
        End Try
    End Function

    Private Shared Function TermLogCount(ByVal Address As String) As Integer
        Return OnTerm(Address, Function(T) If(T.ReadAttendanceLog(False), {}).Length)
    End Function

    ' 1. Download from the main window: batch, known punches, orphans, log cleared, security file, list, AutoExport
    <Fact>
    Public Sub Download_StoresThePunchesClearsTheLogAndExports()
        Dim Export As String = Path.Combine(Folder, "export.txt")
        Terminal("127.0.2.1", "7", Export)
        AddUser("1001")
        MainModule.Config.AutoExport = True
        OpenMain()
        Drive(Sub() Main.TimbDownloadToolStripButton.PerformClick())

        Assert.Equal(2L, Scalar("SELECT COUNT(*) FROM Timbs T JOIN Users U ON U.ID = T.User WHERE U.Code = '1001' AND T.UserCode IS NULL"))
        Assert.Equal(2L, Scalar("SELECT COUNT(*) FROM Timbs WHERE User = 0 AND UserCode = '1002'"))
        Assert.Equal(4L, Scalar("SELECT TimbCount FROM DownloadBatches WHERE IsAuto = 0 AND OKDevices LIKE '%T7%'"))
        Assert.Equal(0, TermLogCount("127.0.2.1"))
        Assert.Equal(CStr(Now.Year), OnTerm("127.0.2.1", Function(T) T.ReadConfig("C_LastDaylightYear")))
        Assert.Equal(64, OnTerm("127.0.2.1", Function(T) T.ReadConfig("C_InstallationID")).Length)
        Assert.Equal(5, File.ReadAllLines(Path.Combine(Folder, "SecurityZTerms.txt")).Length)
        Assert.Equal({"7;1001;202401150801;0", "7;1001;202401151230;1"}, File.ReadAllLines(Export))
        Assert.Equal(2L, Scalar("SELECT COUNT(*) FROM Timbs WHERE Exported = 1"))
        Assert.Equal(1, Main.DownloadBatchesListView.VirtualListSize)
        Pump()
        Assert.Equal("T7", Main.DownloadBatchesListView.Items(0).SubItems(2).Text)
    End Sub

    ' Rules of the download: an unknown code with orphans refused, or a terminal of another installation, fails the terminal and keeps its log
    <Fact>
    Public Sub Download_RefusedTerminalsFailAndKeepTheirLog()
        Terminal("127.0.2.2")
        Terminal("127.0.2.9", "2", Seed:=StandIn.DefaultSeed.Replace("[Options]", "[Options]" & vbLf & "C_InstallationID=ANOTHERPC"))
        AddUser("1001")
        AddUser("1002")
        MainModule.Config.AllowOrphanTimbs = False
        Drive(Sub() Functions.ScaricoTimbrature(False, True, TriState.False, "auto"))

        Assert.Equal(0L, Scalar("SELECT COUNT(*) FROM Timbs WHERE Device = " & Terms.Devices(1).Info.ID))
        Assert.Equal(4L, Scalar("SELECT COUNT(*) FROM Timbs")) ' T1: every code known
        Assert.Equal("T1|T2", CStr(DM.ExecuteScalar("SELECT OKDevices || '|' || KODevices FROM DownloadBatches WHERE IsAuto = 1")))
        Assert.Equal(4, TermLogCount("127.0.2.9"))

        DM.Execute("DELETE FROM Users WHERE Code = '1002'")
        Terminal("127.0.2.10", "3")
        Drive(Sub() Functions.ScaricoTimbrature(False, True, TriState.False, "auto"))
        Assert.Equal(0L, Scalar("SELECT COUNT(*) FROM Timbs WHERE Device = " & Terms.Devices(2).Info.ID))
        Assert.Equal(4, TermLogCount("127.0.2.10"))
    End Sub

    ' 2. Pen-drive import from the main window's button (no removable drive here: the file dialog), monitor on
    <Fact>
    Public Sub PenDrive_ButtonImportsTheFileCountsOnlyNewPunchesAndRenamesIt()
        Row("127.0.2.3", "7")
        AddUser("1001")
        Dim F As String = AttLog("7_attlog.dat", "1001|2024-02-01 08:00:00|1|0|1|0", "1001|2024-02-01 17:00:00|1|1|4|3",
                                 "1001|2024-02-01 08:00:00|1|0|1|0", "9999|2024-02-01 09:00:00|1|0|3|0")
        MainModule.Config.AutoDetectPenDrive = True
        OpenMain()
        Assert.False(Main.DrvMonitor.Active) ' no WMI events here: off, and the button still works
        Dim Texts As New List(Of String)
        Drive(Sub() Main.USBTimbdownloadToolStripButton.PerformClick(), Noting(Texts, FileDialogAnswer(F)))
        Assert.EndsWith("2 nuove timbrature importate e 1 senza utente associato", Texts.Last) ' 3 rows stored

        Assert.Equal(2L, Scalar("SELECT COUNT(*) FROM Timbs WHERE User > 0 AND Device = " & Terms.Devices(0).Info.ID))
        Assert.Equal(1L, Scalar("SELECT COUNT(*) FROM Timbs WHERE User = 0 AND UserCode = '9999'"))
        Assert.Equal(4L, Scalar("SELECT Source FROM Timbs WHERE DateTime = (SELECT MAX(DateTime) FROM Timbs WHERE User > 0)"))
        Assert.Equal(2L, Scalar("SELECT TimbCount FROM DownloadBatches WHERE OKDevices LIKE '%T7%'"))
        Assert.False(File.Exists(F))
        Assert.True(File.Exists(F & ".bak"))
        Assert.Contains("(USB)", File.ReadAllText(Path.Combine(Folder, "SecurityZTerms.txt")))
    End Sub

    ' Rules of the import: the serial number names the terminal (configured, else from the device-info service), a repeated file adds nothing, a bad line rolls its file back
    <Fact>
    Public Sub PenDrive_SerialNumberFileRepeatedAddsNothingAndABadLineRollsBack()
        Row("127.0.2.4", "7", Serial:="ZSTUB000009")
        AddUser("1001")
        Dim Lines As String() = {"1001|2024-02-01 08:00:00|1|0|1|0", "1001|2024-02-01 17:00:00|1|1|1|0"}
        Drive(Sub() Functions.USBDownloadTimbs(), FileDialogAnswer(AttLog("ZSTUB000009_attlog.dat", Lines)))
        Drive(Sub() Functions.USBDownloadTimbs(), FileDialogAnswer(AttLog("ZSTUB000009_attlog.dat", Lines)))
        Assert.Equal(2L, Scalar("SELECT COUNT(*) FROM Timbs"))
        Assert.Equal("2,0", String.Join(",", DM.GetDataTable("SELECT TimbCount FROM DownloadBatches ORDER BY ID").Rows.Cast(Of DataRow).Select(Function(R) R(0))))
        Using Soap As New SoapStandIn() ' a serial number of no configured terminal: the device-info call adds it
            Drive(Sub() Functions.USBDownloadTimbs(), FileDialogAnswer(AttLog("ZREMOTE0001_attlog.dat", Lines)))
        End Using
        Assert.Equal(2L, Scalar("SELECT COUNT(*) FROM Timbs T JOIN Devices D ON D.ID = T.Device WHERE D.SerialNumber = 'ZREMOTE0001'"))

        Dim Bad As String = AttLog("7_attlog.dat", "9999|2024-03-01 07:00:00|1|0|1|0", "1001|2024-03-01 08:00:00|1|0|1|0", "1001|2024-03-01 17:00|1|1|1|0")
        Dim Texts As New List(Of String)
        Drive(Sub() Functions.USBDownloadTimbs(), Noting(Texts, FileDialogAnswer(Bad)))
        Assert.DoesNotContain("senza utente", Texts.Last) ' its orphan was rolled back too
        Assert.Equal(4L, Scalar("SELECT COUNT(*) FROM Timbs"))
        Assert.True(File.Exists(Bad))
        Assert.Contains("7_attlog.dat", Errors())
        Assert.Equal(1L, Scalar("SELECT COUNT(*) FROM DownloadBatches WHERE KODevices LIKE '%T7%'"))
    End Sub

    ''' <summary>Two terminals (T7 exporting to Export, T8 not), users 1001 and 1002 (group G) and six punches in two batches</summary>
    Private Function PunchData(ByVal Export As String) As Integer()
        Dim T7 As Integer = Row("127.0.2.5", "7", Export).Info.ID, T8 As Integer = Row("127.0.2.6", "8").Info.ID
        Dim U1 As Integer = AddUser("1001"), U2 As Integer = AddUser("1002")
        DM.Execute("INSERT INTO UsersGroups (Code, Name, TermIDs) VALUES ('001', 'G', 'ALL')")
        Dim G As Integer = CInt(Scalar("SELECT MAX(ID) FROM UsersGroups"))
        DM.Execute("UPDATE Users SET [Group] = " & G & " WHERE ID = " & U2)
        Dim B1 As Integer = DB.InsertDownloadBatch(False, "b1"), B2 As Integer = DB.InsertDownloadBatch(True, "b2")
        DM.Execute("UPDATE DownloadBatches SET DateTime = @D WHERE ID = " & B1, DM.CreateParameter("@D", DbType.DateTime, Now.AddDays(-1)))
        For Each H As Integer In {8, 12, 13}
            DB.InsertTimb(T7, New Date(2024, 1, 15, H, 0, 0), U1, Nothing, CByte(H Mod 2), AttendanceType.Fingerprint, 0, B1, TimbDirectionEnum.NotSet, Nothing)
        Next
        DB.InsertTimb(T8, New Date(2024, 1, 16, 8, 0, 0), U2, Nothing, 0, AttendanceType.RFID, 0, B2, TimbDirectionEnum.NotSet, Nothing)
        DB.InsertTimb(T8, New Date(2024, 1, 16, 17, 0, 0), U2, Nothing, 1, AttendanceType.RFID, 0, B2, TimbDirectionEnum.NotSet, Nothing)
        DB.InsertTimb(T7, New Date(2024, 1, 17, 9, 0, 0), 0, "9999", 0, AttendanceType.Keyboard, 0, B2, TimbDirectionEnum.NotSet, Nothing)
        DM.CloseConnection()
        Return {U1, G, T8}
    End Function

    ''' <summary>The punch list panel, opened from the main window</summary>
    Private Function OpenPunchList() As TimbsPanel
        OpenMain()
        Main.TimbsToolStripButton.PerformClick()
        Return DirectCast(Main.CurrentPanel, TimbsPanel)
    End Function


    ''' <summary>Errors the program logged</summary>
    Private Function Errors() As String
        OpLog.Close()
        Return String.Join(vbLf, Directory.GetFiles(Path.Combine(Folder, "Log")).SelectMany(Function(F) File.ReadAllLines(F)).Where(Function(L) L.Contains("[Error")))
    End Function

    ''' <summary>Lets the windows paint, as they would before the user's next click</summary>
    Private Shared Sub Pump()
        For I As Integer = 1 To 5
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Next
    End Sub

    Private Shared Function Click(ByVal B As Button) As Boolean
        B.PerformClick()
        Return True
    End Function

    ' 3. Punch list: filters (dates, user, group, terminal, batch, exported), paging, select all / none
    <Fact>
    Public Sub PunchList_FiltersPagesAndSelects()
        Dim IDs As Integer() = PunchData(Nothing)
        Dim P As TimbsPanel = Nothing, LV As ListView = Nothing
        Dim Size As New List(Of Integer)
        Drive(Sub()
                  P = OpenPunchList()
                  LV = P.TimbsListView
                  Size.Add(LV.VirtualListSize) ' from the first of this month: none
                  P.DateFromToolStripTextBox.Text = ""
                  P.ExportedToolStripComboBox.SelectedIndex = 2
                  Size.Add(LV.VirtualListSize)
                  Assert.Equal(New Date(2024, 1, 16, 8, 0, 0).ToString, LV.Items(3).Text)
                  Assert.Equal("9999", LV.Items(5).SubItems(1).Text)
                  P.DateToToolStripTextBox.Text = New Date(2024, 1, 15).ToString("d")
                  P.ExportedToolStripComboBox.SelectedIndex = 0
                  Size.Add(LV.VirtualListSize)
                  P.DateToToolStripTextBox.Text = ""
                  P.UserToolStripComboBox.SelectedIndex = IDText(Of Integer).FindIndexByID(P.UserToolStripComboBox, IDs(0))
                  Size.Add(LV.VirtualListSize)
                  P.UserToolStripComboBox.SelectedIndex = IDText(Of Integer).FindIndexByID(P.UserToolStripComboBox, -IDs(1)) ' group
                  Size.Add(LV.VirtualListSize)
                  P.UserToolStripComboBox.SelectedIndex = 0
                  P.DeviceToolStripComboBox.SelectedIndex = IDText(Of Integer).FindIndexByID(P.DeviceToolStripComboBox, IDs(2))
                  Size.Add(LV.VirtualListSize)
                  P.DeviceToolStripComboBox.SelectedIndex = 0
              End Sub)
        Drive(Sub() P.BatchBrowseToolStripButton.PerformClick(),
              Function(F)
                  If Not TypeOf F Is BatchDownloadDialog Then Return False
                  DirectCast(F, BatchDownloadDialog).DownloadBatchesListView.SelectedIndices.Add(1) ' the older batch, b1
                  Return Click(DirectCast(F, BatchDownloadDialog).OKBtn)
              End Function)
        Size.Add(LV.VirtualListSize)
        Drive(Sub() P.BatchBrowseToolStripButton.PerformClick(), Function(F) TypeOf F Is BatchDownloadDialog AndAlso Click(DirectCast(F, BatchDownloadDialog).NoSelectionButton))
        Drive(Sub() P.ExportedToolStripComboBox.SelectedIndex = 1)
        Size.Add(LV.VirtualListSize)
        Assert.Equal({0, 6, 3, 3, 2, 2, 3, 0}, Size)

        Drive(Sub() P.ExportedToolStripComboBox.SelectedIndex = 0)
        Drive(Sub() P.SelezionaTuttoToolStripMenuItem.PerformClick())
        Assert.Equal(6, LV.SelectedIndices.Count)
        Drive(Sub() P.DeselezionaTuttoToolStripMenuItem.PerformClick())
        Assert.Equal(0, LV.SelectedIndices.Count)
        Assert.Equal("", Errors())
    End Sub

    ' 3. Punch list: mark exported / to export (under the "not exported" filter), export files of each terminal, spreadsheet
    <Fact>
    Public Sub PunchList_MarksWritesTheExportFilesAndTheSpreadsheet()
        PunchData(Path.Combine(Folder, "T7-{year}.txt"))
        Dim P As TimbsPanel = Nothing
        Drive(Sub()
                  P = OpenPunchList()
                  P.DateFromToolStripTextBox.Text = ""
                  P.ExportedToolStripComboBox.SelectedIndex = 2
                  Main.Height = 260 ' the list longer than the window: some rows never shown before the marking
                  Pump()
                  P.SelezionaTuttoToolStripMenuItem.PerformClick()
                  P.ImpostaDaNonEsportareToolStripMenuItem.PerformClick()
                  Assert.Equal(6L, Scalar("SELECT COUNT(*) FROM Timbs WHERE Exported = 1"))
                  Assert.Equal(0, P.TimbsListView.VirtualListSize)
                  P.ExportedToolStripComboBox.SelectedIndex = 0
                  P.TimbsListView.SelectedIndices.Add(0)
                  P.ImpostaDaEsportareToolStripMenuItem.PerformClick()
                  Assert.Equal(5L, Scalar("SELECT COUNT(*) FROM Timbs WHERE Exported = 1"))
                  P.SelezionaTuttoToolStripMenuItem.PerformClick()
                  P.ImpostaDaEsportareToolStripMenuItem.PerformClick()
                  P.ExportToolStripButton.PerformClick()
              End Sub)
        ' T8 has no export file; the orphan punch of T7 is not exported
        Assert.Equal({"7;1001;202401150800;0", "7;1001;202401151200;0", "7;1001;202401151300;1"}, File.ReadAllLines(Path.Combine(Folder, "T7-" & Now.Year & ".txt")))
        Assert.Equal(3L, Scalar("SELECT COUNT(*) FROM Timbs WHERE Exported = 1 AND Device = (SELECT ID FROM Devices WHERE Code = '7')"))
        Assert.Equal(3L, Scalar("SELECT COUNT(*) FROM Timbs WHERE Exported = 1"))

        Dim Sheet As String = Path.Combine(Folder, "punches.csv")
        Drive(Sub() P.ExcelExportToolStripButton.PerformClick(), FileDialogAnswer(Sheet))
        Dim Lines As String() = File.ReadAllLines(Sheet)
        Assert.Equal(7, Lines.Length)
        Assert.Contains("9999", Lines(6))
        Assert.Equal("", Errors())
    End Sub

    ' 3. Punch list: a click just after the date and batch labels reaches their boxes
    <Fact>
    Public Sub PunchList_DateAndBatchBoxesAreReachedAfterTheirLabels()
        Dim P As TimbsPanel = Nothing
        Drive(Sub() P = OpenPunchList())
        Dim After = Function(L As ToolStripItem) P.MainToolStrip.GetChildAtPoint(New Drawing.Point(L.Bounds.Right + 40, L.Bounds.Top + L.Height \ 2))
        Assert.Same(P.DateFromToolStripTextBox.TextBox, After(P.DateTitleToolStripLabel))
        Assert.Same(P.DateToToolStripTextBox.TextBox, After(P.ToolStripLabel2))
        Assert.Same(P.BatchToolStripTextBox.TextBox, After(P.BatchTitleToolStripLabel))
    End Sub

    ' The punch list open when the program closes is disposed (left to its finalizer, it brought Mono down)
    <Fact>
    Public Sub PunchList_IsDisposedWhenTheProgramCloses()
        Dim P As TimbsPanel = Nothing
        Drive(Sub() P = OpenPunchList())
        Drive(Sub() Main.Close())
        Pump()
        Assert.True(P.IsDisposed)
    End Sub

    ' Export record formatting through ParamField: export code over code, numeric forms, widths, AutoSense by position in the day
    <Fact>
    Public Sub ExportFiles_FormatEachRecordFromTheTerminalsTemplate()
        Dim Export As String = Path.Combine(Folder, "out.txt")
        Dim T As Integer = Row("127.0.2.7", "12", Export, "{UserNumCode:00000000}{DateTime:yyyyMMddHHmm}{TermCodeAsNum:000}|{UserCode,-5}|{AutoSense:[E;U]}|{WeekDay}").Info.ID
        Dim U1 As Integer = AddUser("0045"), U2 As Integer = AddUser("1002", "A12")
        For Each H As Integer In {8, 12, 13}
            DB.InsertTimb(T, New Date(2024, 1, 15, H, 0, 0), U1, Nothing, 0, AttendanceType.Fingerprint, 0, 0, TimbDirectionEnum.NotSet, Nothing)
        Next
        DB.InsertTimb(T, New Date(2024, 1, 16, 9, 0, 0), U2, Nothing, 0, AttendanceType.Fingerprint, 0, 0, TimbDirectionEnum.NotSet, Nothing)
        DM.CloseConnection()
        Drive(Sub() Assert.True(Functions.WriteExportFiles()))
        Assert.Equal({"00000045202401150800012|0045 |E|1", "00000045202401151200012|0045 |U|1", "00000045202401151300012|0045 |E|1",
                      "00000000202401160900012|A12  |E|2"}, File.ReadAllLines(Export))
        Assert.Equal(4L, Scalar("SELECT COUNT(*) FROM Timbs WHERE Exported = 1"))
    End Sub

    ' 4. Orphan punches reassociated to the user whose code now exists (from the punch list)
    <Fact>
    Public Sub Reassociate_GivesOrphanPunchesToTheirNewUser()
        Dim T As Integer = Row("127.0.2.8", "7").Info.ID
        DB.InsertTimb(T, New Date(2024, 1, 15, 8, 0, 0), 0, "1002", 0, AttendanceType.Fingerprint, 0, 0, TimbDirectionEnum.NotSet, Nothing)
        DB.InsertTimb(T, New Date(2024, 1, 15, 9, 0, 0), 0, "9999", 0, AttendanceType.Fingerprint, 0, 0, TimbDirectionEnum.NotSet, Nothing)
        Dim U As Integer = AddUser("1002")
        Dim Started As Boolean = False
        Drive(Sub() OpenPunchList().TimbsReassocToolStripButton.PerformClick(),
              Function(F)
                  If Not TypeOf F Is TimbsReassocDialog Then Return False
                  Dim D As TimbsReassocDialog = DirectCast(F, TimbsReassocDialog)
                  If Not Started Then Started = Click(D.RecoverButton)
                  Return D.ProgressBar.Visible ' busy: leave it open
              End Function)
        Assert.Equal(U.ToString, CStr(DM.ExecuteScalar("SELECT User FROM Timbs WHERE UserCode IS NULL")))
        Assert.Equal(0L, Scalar("SELECT User FROM Timbs WHERE UserCode = '9999'"))
        Assert.Equal("", Errors())
    End Sub

End Class
