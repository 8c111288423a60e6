Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Reporting.WinForms
Imports Xunit
Imports ZENMEFEN.PELLERIACom

''' <summary>Time cards (CartelliniPanel, TimeCardCalc, TCGEN) and punch corrections (TimbEditPanel, DayTimbsEditControl, AddTimbDialog)</summary>
Public Class TimeCardTests
    Implements IDisposable

    Private Shared ReadOnly March As New Date(2024, 3, 1)
    Private ReadOnly Folder As String = TestEnv.NewFolder()
    Private Rossi, Verdi, T1, T2 As Integer
    Private Main As MainForm

    ''' <summary>
    ''' Start at the given level on a fresh database: terminals T1, T2; Rossi (active, group G1), Verdi (inactive).
    ''' Rossi, March 2024: Mon 4th 08:07:40 12:02 (T1) 13:00 17:08 (T2); Tue 5th 08:00 16:30 (T1). Verdi: Wed 6th 09:00 10:00 (T1).
    ''' </summary>
    Private Sub Start(Optional Level As Integer = 1)
        Assert.True(TestEnv.StartProgram(Folder, Level))
        DM.Execute("INSERT INTO Devices (URI, Name, Code, Active) VALUES ('UDP://127.0.4.1:4370', 'T1', '1', 1), ('UDP://127.0.4.2:4370', 'T2', '2', 1)")
        DB.LoadTerms()
        T1 = CInt(DM.ExecuteScalar("SELECT ID FROM Devices WHERE Code = '1'")) : T2 = CInt(DM.ExecuteScalar("SELECT ID FROM Devices WHERE Code = '2'"))
        Dim G As New UsersGroupInfo(0, "G1", "Gruppo 1", "ALL")
        DB.SaveUsersGroup(G)
        Rossi = DB.SaveUser(New DBUserInfo With {.Code = "1", .Name = "Mario", .Surname = "Rossi", .Active = True, .Group = G})
        Verdi = DB.SaveUser(New DBUserInfo With {.Code = "2", .Name = "Luca", .Surname = "Verdi", .Active = False})
        Punch(Rossi, T1, "2024-03-04 08:07:40", "2024-03-04 12:02", "2024-03-05 08:00", "2024-03-05 16:30")
        Punch(Rossi, T2, "2024-03-04 13:00", "2024-03-04 17:08")
        Punch(Verdi, T1, "2024-03-06 09:00", "2024-03-06 10:00")
    End Sub

    Private Shared Sub Punch(User As Integer, Term As Integer, ParamArray Times As String())
        For Each T In Times
            Call New TimbInfo With {.DeviceID = Term, .DateTime = Date.Parse(T), .UserID = User}.WriteToDB()
        Next
    End Sub

    Private Sub OpenMain()
        MainModule.Config.AutoDetectAtStart = False
        MainModule.Config.AutoDetectPenDrive = False
        MainModule.Config.CheckUpdatesAtStartup = False
        Main = TestEnv.NewMainForm()
        TestEnv.ConfirmDialogs(Sub() Main.Show())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Main IsNot Nothing Then Main.Dispose()
        MainFrm = Nothing
    End Sub

    ''' <summary>Runs Action; an AddTimbDialog gets the time At and its OK, any other modal window OK (returns how many)</summary>
    Private Shared Function Drive(Action As Action, Optional At As TimeSpan = Nothing) As Integer
        Dim Others As Integer = 0
        Using T As New Timer With {.Interval = 200}
            AddHandler T.Tick, Sub()
                                   For Each F In Application.OpenForms.Cast(Of Form).Where(Function(X) X.Modal).ToList()
                                       Dim D = TryCast(F, AddTimbDialog)
                                       If D Is Nothing Then Others += 1 : F.DialogResult = DialogResult.OK : Continue For
                                       D.TimbTimeDateTimePicker.Value = D.DayDate + At
                                       D.OKBtn.PerformClick()
                                   Next
                               End Sub
            T.Start()
            Action()
        End Using
        Return Others
    End Function

    ''' <summary>Generate on the panel, waiting for its worker; the rows its viewer shows</summary>
    Private Shared Function Generate(P As CartelliniPanel) As DataRow()
        P.TopPanelCollapsed = False ' as a click on the separator does after a card
        Assert.Equal(0, Drive(Sub() ' no error message
                                  P.GenerateButton.PerformClick()
                                  Do
                                      Application.DoEvents()
                                  Loop While P.BackgroundWorker.IsBusy
                              End Sub))
        Dim Viewer = P.MainSplitContainer.Panel2.Controls.OfType(Of ReportViewer).Single()
        Return CType(Viewer.Controls.OfType(Of DataGridView).Single().DataSource, DataTable).Rows.Cast(Of DataRow).ToArray()
    End Function

    Private Shared Function Names(Rows As IEnumerable(Of DataRow)) As String
        Return String.Join(",", Rows.Select(Function(R) R("Surname") & If(R.Table.Columns.Contains("TermName") AndAlso R("TermName").ToString() <> "", "/" & R("TermName").ToString(), "")).Distinct())
    End Function

    Private Shared Function Day(Rows As IEnumerable(Of DataRow), D As Integer, Optional Surname As String = "Rossi") As DataRow
        Return Rows.Single(Function(R) CDate(R("Day")) = March.AddDays(D - 1) AndAlso CStr(R("Surname")) = Surname)
    End Function

    <Fact>
    Public Sub Cards_FromTheMainWindowPerUserGroupAndMonthShownInTheViewerOptionsSaved()
        Start()
        OpenMain()
        Main.CartelliniToolStripButton.PerformClick()
        Dim P = Main.ContentPanel.Controls.OfType(Of CartelliniPanel).Single()
        Assert.False(P.OrigTimbsCheckBox.Checked) ' the saved (default) choice outlives the panel's own start
        P.MonthComboBox.SelectedIndex = IDText(Of Date).FindIndexByID(P.MonthComboBox, March, -1)

        Dim Rows = Generate(P) ' all active users, rounding 15 (the default)
        Assert.Equal("Rossi", Names(Rows))
        Assert.Equal("16:15", Rows(0)("WorkedTime"))
        Assert.Equal({#3/4/2024 8:15#, #3/4/2024 12:00#, #3/4/2024 1:00PM#, #3/4/2024 5:00PM#}, {"Timb1", "Timb2", "Timb3", "Timb4"}.Select(Function(C) CDate(Day(Rows, 4)(C))))
        Assert.Equal("07:45", Day(Rows, 4)("WorkedHours"))

        P.ShowFiredUsersCheckBox.Checked = True
        P.GroupComboBox.SelectedIndex = P.GroupComboBox.FindIndexByID("G1", 0)
        Assert.Equal("Rossi", Names(Generate(P)))
        P.GroupComboBox.SelectedIndex = 0
        Assert.Equal("Rossi,Verdi", Names(Generate(P)))
        P.UserComboBox.SelectedIndex = IDText(Of Integer).FindIndexByID(P.UserComboBox, Verdi, -1)
        Assert.Equal("Verdi", Names(Generate(P)))

        P.ArrotComboBox.SelectedIndex = IDText(Of Integer).FindIndexByID(P.ArrotComboBox, 60, -1)
        P.OrigTimbsCheckBox.Checked = True
        P.GroupByTermCheckBox.Checked = True
        Main.CartelliniToolStripButton.PerformClick() ' closed, opened again: the options come back
        Main.CartelliniToolStripButton.PerformClick()
        P = Main.ContentPanel.Controls.OfType(Of CartelliniPanel).Single()
        Assert.Equal(60, IDText(Of Integer).GetSelectedID(P.ArrotComboBox, 0))
        Assert.True(P.OrigTimbsCheckBox.Checked AndAlso P.GroupByTermCheckBox.Checked)
        Assert.Equal({"60", "True", "True"}, {"Arrot", "CartShowOrig", "CartGroupByTerm"}.Select(Function(K) DB.GetConfig(K)))
    End Sub

    <Fact>
    Public Sub Cards_InactiveUsersOriginalTimesRoundingPerTerminalAndEmptyCards()
        Start()
        DB.SaveUser(New DBUserInfo With {.Code = "3", .Name = "Anna", .Surname = "Bianchi", .Active = True})
        Dim Calc As New TimeCardCalc, Rep As New LocalReport, Subreports As Integer
        AddHandler Calc.CartellinoSubreportProcessing, Sub() Subreports += 1
        Dim All = Function() TimeCardCalc.SelectionInfo.CreateForAllUsers(March)
        Dim Run = Function(Sel As TimeCardCalc.SelectionInfo, Arrot As Integer) Cards(Calc, Rep, Sel, Arrot)

        ' rounding: entries up, exits down
        For Each R In {(0, "16:33"), (5, "16:25"), (15, "16:15"), (30, "16:00"), (60, "15:00")}
            Assert.Equal(R.Item2, Run(All(), R.Item1)(0)("WorkedTime"))
        Next
        ' original times: the card shows the punches as clocked, the totals stay rounded
        Assert.Equal("16:15", Cards(Calc, Rep, All(), 15, Orig:=True)(0)("WorkedTime"))
        Assert.Equal(#3/4/2024 8:07:40#, Calc.CartellinoDataSet.Days.Select("UserID = " & Rossi, "Day")(3)("Timb1"))
        ' inactive users, empty cards, a group
        Assert.Equal("Rossi", Names(Run(All(), 15)))
        Assert.Equal("Rossi,Verdi", Names(Cards(Calc, Rep, All(), 15, Fired:=True)))
        Assert.Equal("Bianchi,Rossi,Verdi", Names(Cards(Calc, Rep, All(), 15, Fired:=True, HideEmpty:=False)))
        Assert.Equal("Rossi", Names(Cards(Calc, Rep, TimeCardCalc.SelectionInfo.CreateForUserGroup("G1", March), 15, Fired:=True)))
        Assert.Throws(Of ArgumentException)(Function() Run(TimeCardCalc.SelectionInfo.CreateForUserGroup("XX", March), 15))
        ' per terminal: one card per user and terminal, each with its own days
        Dim ByTerm = Cards(Calc, Rep, All(), 15, ByTerm:=True, Fired:=True)
        Assert.Equal("Rossi/T1,Rossi/T2,Verdi/T1", Names(ByTerm))
        Assert.Equal({"12:15", "04:00", "01:00"}, ByTerm.Select(Function(R) CStr(R("WorkedTime"))))
        Assert.Equal("04:00", Calc.CartellinoDataSet.Days.Select("TermID = " & T2 & " AND Day = #3/4/2024#")(0)("WorkedHours"))

        ' the report reused for each run calls its subreport once per card
        Subreports = 0
        Dim Rendered = AsText(Rep.Render("PDF"))
        Assert.Equal(3, Subreports)
        Assert.Contains("TermName", Rendered)
        ' a month of 24 hours or more in hours and minutes, as its days
        Punch(Verdi, T1, "2024-03-07 08:00", "2024-03-07 20:00", "2024-03-08 08:00", "2024-03-08 21:15")
        Dim V = Cards(Calc, Rep, All(), 15, Fired:=True).Single(Function(R) CStr(R("Surname")) = "Verdi")
        Assert.Equal({"26:15", "13:15"}, {CStr(V("WorkedTime")), CStr(Calc.CartellinoDataSet.Days.Select("UserID = " & Verdi & " AND Day = #3/8/2024#")(0)("WorkedHours"))})
    End Sub

    ''' <summary>Calc's cards for the selection with these options (the report set up as the program does)</summary>
    Private Shared Function Cards(Calc As TimeCardCalc, Rep As LocalReport, Sel As TimeCardCalc.SelectionInfo, Arrot As Integer, Optional ByTerm As Boolean = False,
                                  Optional Orig As Boolean = False, Optional Fired As Boolean = False, Optional HideEmpty As Boolean = True) As DataRow()
        Sel.Arrotondamento = Arrot : Sel.GroupByTerm = ByTerm : Sel.ShowOrigTimbs = Orig : Sel.FiredUsersToo = Fired : Sel.HideEmpty = HideEmpty
        Calc.InitLocalReport(Rep, ByTerm)
        Calc.Calc(Sel)
        Return Calc.CartellinoDataSet.Cartellini.Rows.Cast(Of DataRow).ToArray()
    End Function

    Private Shared Function AsText(Bytes As Byte()) As String
        Return Text.Encoding.UTF8.GetString(Bytes)
    End Function

    <Fact>
    Public Sub Tcgen_WritesTheCardFilesItNames()
        Dim Out = Path.Combine(Folder, "out")
        Start()
        MainModule.Config.AutoArchive = False ' March 2024 stays in the database at the next start
        DB.SetConfig("CartGroupByTerm", True)
        Assert.False(TestEnv.StartProgram(Folder, 1, {"/HIDEUI", "/TCGEN:PDF", "/TCGENPATH:" & Out, "/TCGENOPT:SINGLE", "/TCGENMONTH:2024-03"}))
        Dim Pdf = File.ReadAllText(Path.Combine(Out, "Cartellini 2024-03.pdf"))
        Assert.Contains("Rossi", Pdf)
        Assert.Contains(vbTab & "T2" & vbTab, Pdf) ' the saved per-terminal option is kept
        Assert.DoesNotContain("Verdi", Pdf)

        Assert.False(TestEnv.StartProgram(Folder, 1, {"/HIDEUI", "/TCGEN:Excel", "/TCGENPATH:" & Out, "/TCGENOPT:MULTI", "/TCGENGROUP:G1", "/TCGENMONTH:2024-03"}))
        Assert.Equal({"Cartellini 2024-03.pdf", "Cartellino 2024-03 Rossi Mario.xls"}, Directory.GetFiles(Out).Select(Function(F) Path.GetFileName(F)).OrderBy(Function(F) F))
        Assert.Contains("Rossi;Mario", File.ReadAllText(Path.Combine(Out, "Cartellino 2024-03 Rossi Mario.xls")))
    End Sub

    <Fact>
    Public Sub Pwzcom_HidesTheTimeCardPanelsAndRefusesTcgen()
        Dim Out = Path.Combine(Folder, "out")
        Start(0)
        Assert.Throws(Of ArgumentException)(Function() New StartParamsInfo({"/TCGEN:PDF"}))
        Assert.False(TestEnv.StartProgram(Folder, 0, {"/HIDEUI", "/TCGEN:PDF", "/TCGENPATH:" & Out}))
        Assert.False(Directory.Exists(Out))
        Assert.True(TestEnv.StartProgram(Folder, 0))
        OpenMain()
        Assert.False(Main.CartelliniToolStripButton.Visible OrElse Main.TimbEditToolStripButton.Visible)
    End Sub

    Private Shared Function DayControl(P As TimbEditPanel, D As Integer) As DayTimbsEditControl
        Return P.ContentPanel.Controls.OfType(Of DayTimbsEditControl).Single(Function(C) C.DayDate.Day = D)
    End Function

    Private Shared Function Picker(P As TimbEditPanel, D As Integer, At As Date) As DateTimePicker
        Return DayControl(P, D).GetTimbControls().Single(Function(C) C.Value = At)
    End Function

    ''' <summary>Right click on a punch, then the menu entry</summary>
    Private Shared Sub Menu(P As TimbEditPanel, D As Integer, At As Date, Item As Func(Of DayTimbsEditControl, ToolStripItem))
        Dim C = DayControl(P, D)
        Dim Pk = Picker(P, D, At)
        ' a right click (WM_CONTEXTMENU) opens the punch's menu
        GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Pk, {Message.Create(Pk.Handle, &H7B, Pk.Handle, New IntPtr(-1))})
        Item(C).PerformClick()
        C.TimbContextMenu.Close()
    End Sub

    Private Shared Function Edits() As String
        Return String.Join(",", DM.GetDataTable("SELECT Operation, DateTime, Device FROM TimbEdits ORDER BY DateTime").Rows.Cast(Of DataRow).Select(
                           Function(R) R(0) & CDate(R(1)).ToString("dd HH:mm") & "/" & R(2).ToString()))
    End Function

    <Fact>
    Public Sub Corrections_ChangeDeleteAddSetTerminalRestoreAndTotals()
        Start()
        MainModule.Config.VirtualMidnightTime = New TimeSpan(4, 0, 0)
        DB.SetConfig("Arrot", "0")
        OpenMain()
        Main.TimbEditToolStripButton.PerformClick()
        Dim P = Main.ContentPanel.Controls.OfType(Of TimbEditPanel).Single()
        P.CurrentUserID = Rossi
        P.CurrentMonth = March
        Assert.Equal({"16:33", "2"}, {P.TotalTimeValueLabel.Text, P.WorkedDayValueLabel.Text})

        ' change 12:02 to 12:30; 13:00 to 12:30 too is refused
        Dim Pk = Picker(P, 4, #3/4/2024 12:02#)
        Pk.Value = #3/4/2024 12:30#
        DayControl(P, 4).TimbControl_LostFocus(Pk, EventArgs.Empty)
        Pk = Picker(P, 4, #3/4/2024 1:00PM#)
        Pk.Value = #3/4/2024 12:30#
        Drive(Sub() DayControl(P, 4).TimbControl_LostFocus(Pk, EventArgs.Empty))
        Assert.True(Pk.Font.Strikeout)
        Assert.Equal("C04 12:30/0", Edits())
        ' delete 17:08; add 02:00 on the 4th (before the virtual midnight: stored on the 5th, counted on the 4th), on T2
        Menu(P, 4, #3/4/2024 5:08PM#, Function(C) C.EliminaToolStripMenuItem)
        Drive(Sub() DayControl(P, 4).AddTimbButton.PerformClick(), New TimeSpan(2, 0, 0))
        Menu(P, 4, #3/5/2024 2:00#, Function(C) C.ImpostaTerminaleToolStripMenuItem.DropDownItems.Cast(Of ToolStripItem).Single(Function(I) I.Text.Contains("T2")))
        Assert.Equal("C04 12:30/0,D04 17:08/0,C05 02:00/" & T2, Edits())
        Assert.Equal("17:23", DayControl(P, 4).TotHoursLabel.Text) ' 08:07-12:30, 13:00-02:00
        Assert.Equal({"25:53", "2"}, {P.TotalTimeValueLabel.Text, P.WorkedDayValueLabel.Text})

        ' the time card takes the corrected punches
        Dim Calc As New TimeCardCalc, Sel = TimeCardCalc.SelectionInfo.CreateForSingleUser(Rossi, March)
        Sel.Arrotondamento = 0
        Calc.InitLocalReport(New LocalReport, False)
        Calc.Calc(Sel)
        Dim D4 = Calc.CartellinoDataSet.Days.Select("Day = #3/4/2024#")(0)
        Assert.Equal({#3/4/2024 8:07#, #3/4/2024 12:30#, #3/4/2024 1:00PM#, #3/5/2024 2:00#}, {1, 2, 3, 4}.Select(Function(I) CDate(D4("Timb" & I))))
        Assert.Equal({True, False, True, False}, {1, 2, 3, 4}.Select(Function(I) CBool(D4("Timb" & I & "IsOrig"))))
        Assert.Equal("17:23", D4("WorkedHours"))

        ' restore the punch, then the day, then (after adding a punch to the 31st) the month
        Menu(P, 4, #3/4/2024 12:30#, Function(C) C.RipristinaOriginaleToolStripMenuItem)
        Assert.Equal("D04 17:08/0,C05 02:00/" & T2, Edits())
        Drive(Sub() DayControl(P, 4).RipristinaGiornoTimbButton.PerformClick())
        Assert.Equal("", Edits())
        Drive(Sub() DayControl(P, 31).AddTimbButton.PerformClick(), New TimeSpan(2, 0, 0)) ' stored on April 1st, counted on March 31st
        Assert.Equal({"16:33", "3"}, {P.TotalTimeValueLabel.Text, P.WorkedDayValueLabel.Text})
        Drive(Sub() GetType(TimbEditPanel).GetMethod("MonthResetLinkLabel_LinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(P, {Nothing, Nothing}))
        Assert.Equal("", Edits())
        Assert.Equal({"16:33", "2"}, {P.TotalTimeValueLabel.Text, P.WorkedDayValueLabel.Text})
    End Sub

    <Fact>
    Public Sub Corrections_AChangeOntoTheMinuteOfAnotherOriginalPunchIsRefused()
        Start()
        OpenMain()
        Main.TimbEditToolStripButton.PerformClick()
        Dim P = Main.ContentPanel.Controls.OfType(Of TimbEditPanel).Single()
        P.CurrentUserID = Rossi
        P.CurrentMonth = March
        Dim Pk = Picker(P, 4, #3/4/2024 1:00PM#)
        Pk.Value = #3/4/2024 12:02#
        Drive(Sub() DayControl(P, 4).TimbControl_LostFocus(Pk, EventArgs.Empty))
        Assert.True(Pk.Font.Strikeout)
        Assert.Equal("", Edits())
    End Sub

    <Fact>
    Public Sub Rules_RoundingAndPairingAcrossTheVirtualMidnightAndOver16HoursMonthSummary()
        Start()
        MainModule.Config.VirtualMidnightTime = New TimeSpan(4, 0, 0)
        ' Verdi: 4th 08:52-12:08; 6th 09:00-10:00 and 22:10 - 7th 02:50 (day 6); 8th 01:10-03:50 (day 7). Rossi: 11th 04:30 and 20:50, 16 h apart
        Punch(Verdi, T1, "2024-03-04 08:52", "2024-03-04 12:08", "2024-03-06 22:10", "2024-03-07 02:50", "2024-03-08 01:10", "2024-03-08 03:50")
        Punch(Rossi, T1, "2024-03-11 04:30", "2024-03-11 20:50")
        Dim L = TimbEditResultInfoList.LoadFromDB(Verdi, March + MainModule.Config.VirtualMidnightTime, March.AddMonths(1) + MainModule.Config.VirtualMidnightTime)
        L.Arrotonda(15)
        Assert.Equal({"04 09:00", "04 12:00", "06 09:00", "06 10:00", "06 22:15", "07 02:45", "08 01:15", "08 03:45"},
                     L.OrderBy(Function(T) T.DateTime).Select(Function(T) T.ArrotDateTime.ToString("dd HH:mm")))
        Dim Far = TimbEditResultInfoList.LoadFromDB(Rossi, #3/11/2024#, #3/12/2024#)
        Far.Arrotonda(15)
        Assert.Equal({#3/11/2024 4:30#, #3/11/2024 9:00PM#}, Far.Select(Function(T) T.ArrotDateTime)) ' both entries

        Assert.Equal(New TimeSpan(5, 30, 0), L.GetDaySummary(#3/6/2024#).UserWorkedTime)
        Assert.Equal(New TimeSpan(2, 30, 0), L.GetDaySummary(#3/7/2024#).UserWorkedTime)
        Dim S = L.CalcMonthSummary(2024, 3)
        Assert.Equal({3, 31, 21, 10}, {S.UserWorkedDays, S.MonthDays, S.WorkingDays, S.Holidays})
        Assert.Equal(New TimeSpan(11, 0, 0), S.UserWorkedTime) ' 3:00 + 5:30 + 2:30
    End Sub

    <Fact>
    Public Sub Rules_MonthSummaryLeavesOutAPunchOfThePreviousMonthsLastVirtualDay()
        Start()
        MainModule.Config.VirtualMidnightTime = New TimeSpan(4, 0, 0)
        ' April 1st 01:00 counts for March 31st, a day April has not; 08:00-12:00 is April 1st
        Punch(Verdi, T1, "2024-04-01 01:00", "2024-04-01 08:00", "2024-04-01 12:00")
        Dim S = TimbEditResultInfoList.LoadFromDB(Verdi, #4/1/2024#, #5/1/2024#).CalcMonthSummary(2024, 4)
        Assert.Equal(1, S.UserWorkedDays)
        Assert.Equal(New TimeSpan(4, 0, 0), S.UserWorkedTime)
    End Sub

End Class
