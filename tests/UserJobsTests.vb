Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports ZENMEFEN.PELLERIACom
Imports ZENMEFEN.ZLib

''' <summary>Users and work-code jobs through the program's panels and functions, against a terminal stand-in (127.0.3.x)</summary>
Public Class UserJobsTests

#Region " Helpers "
    ''' <summary>Fresh program and database, with one active terminal: a stand-in on Address</summary>
    Private Shared Function Start(ByVal Address As String) As StandIn
        Assert.True(TestEnv.StartProgram())
        Dim S As New StandIn(Address, Nothing, "-q")
        DM.Execute("INSERT INTO Devices (URI, Name, Code, Active, Model, Platform, SerialNumber, UsercodeMaxLen) VALUES ('UDP://" & Address & ":4370', 'T1', '1', 1, 'PW140', 'ZMM220_TFT', 'ZSTUB000001', 9)")
        DB.LoadTerms()
        Return S
    End Function

    Private Shared Function AddUser(ByVal Code As String, ByVal Surname As String, Optional ByVal Active As Boolean = True, Optional ByVal Group As UsersGroupInfo = Nothing) As DBUserInfo
        Dim U As New DBUserInfo With {.Code = Code, .Name = "N" & Code, .Surname = Surname, .Active = Active, .Group = Group}
        U.Save()
        Return U
    End Function

    ''' <summary>Runs Action while every modal window is answered: with the action Answer gives for it (posted once), else with OK (No to a Yes/No box)</summary>
    Private Shared Sub Answering(ByVal Action As Action, Optional ByVal Answer As Func(Of Form, Action) = Nothing)
        Dim Answered As New HashSet(Of Form), Errors As New List(Of String)
        Using T As New Timer With {.Interval = 200}
            AddHandler T.Tick, Sub()
                                   For Each F As Form In Application.OpenForms.Cast(Of Form).ToList
                                       If Not F.Modal OrElse Answered.Contains(F) Then Continue For
                                       If F.GetType.Name = "FriendlyExceptionForm" Then Errors.Add(String.Join(" ", F.Controls.Cast(Of Control).Select(Function(C) C.Text)))
                                       Dim A As Action = If(Answer Is Nothing, Nothing, Answer(F))
                                       If A IsNot Nothing Then
                                           Answered.Add(F) : F.BeginInvoke(A)
                                       Else
                                           F.DialogResult = If(F.Controls.OfType(Of Button).Any(Function(B) B.Text = "No"), DialogResult.No, DialogResult.OK)
                                       End If
                                   Next
                               End Sub
            T.Start()
            Action()
        End Using
        Assert.True(Errors.Count = 0, String.Join(vbLf, Errors)) ' no error window on the way
    End Sub

    ''' <summary>A DevicesDialog: picks its first terminal and confirms</summary>
    Private Shared Function PickTerminal(ByVal F As Form) As Action
        If Not TypeOf F Is ZENMEFEN.WinForms.ZLib.DevicesDialog Then Return Nothing
        Return Sub()
                   Dim LV As ListView = CType(F.Controls.Find("DevicesListView", True)(0), ListView)
                   LV.Items(0).Checked = True
                   LV.Items(0).Selected = True
                   CType(F.Controls.Find("OKBtn", True)(0), Button).PerformClick()
               End Sub
    End Function

    ''' <summary>Mono's save-file dialog: types FileName and saves</summary>
    Private Shared Function SaveAs(ByVal F As Form, ByVal FileName As String) As Action
        Dim Save As Button = F.Controls.OfType(Of Button).FirstOrDefault(Function(B) B.Text = "Save")
        If Save Is Nothing Then Return Nothing
        Return Sub()
                   F.Controls.OfType(Of ComboBox).First(Function(C) C.DropDownStyle <> ComboBoxStyle.DropDownList).Text = FileName
                   Save.PerformClick()
               End Sub
    End Function

    Private Shared Sub WaitFor(ByVal Condition As Func(Of Boolean))
        Dim Limit As Date = Now.AddSeconds(10)
        While Not Condition() AndAlso Now < Limit
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
        Assert.True(Condition())
    End Sub

    ''' <summary>A panel on a shown window (its Load runs); disposing the window disposes the panel</summary>
    Private Shared Function Host(ByVal Panel As Control) As Form
        Dim F As New Form
        F.Controls.Add(Panel)
        Answering(Sub() F.Show())
        Return F
    End Function

    Private Shared Function Listed(ByVal LV As ListView) As String()
        Return LV.Items.Cast(Of ListViewItem).Select(Function(I) I.Text).OrderBy(Function(C) C).ToArray
    End Function

    Private Shared Sub SelectOnly(ByVal LV As ListView, ParamArray Texts As String())
        LV.SelectedItems.Clear()
        For Each I As ListViewItem In LV.Items
            I.Selected = Texts.Contains(I.Text)
        Next
    End Sub

    ''' <summary>Reads the stand-in with the program's own terminal class</summary>
    Private Shared Function OnTerminal(Of T)(ByVal Address As String, ByVal Read As Func(Of ZTerm, T)) As T
        Dim Term As ZTerm = ZTermFactory.Create("UDP://" & Address & ":4370")
        Assert.Equal(ConnectResult.Connected, Term.Connect(0))
        Try
            Return Read(Term)
        Finally
            Term.Disconnect(False)
        End Try
    End Function

    Private Shared Function TermUserCodes(ByVal Address As String) As String()
        Return OnTerminal(Address, Function(T) T.ReadUsers().Cast(Of UserInfo).Select(Function(U) U.Code).OrderBy(Function(C) C).ToArray)
    End Function
#End Region

#Region " Users panel "
    <Fact>
    Public Sub UsersPanel_ListsAndFiltersByStateGroupAndText()
        Assert.True(TestEnv.StartProgram())
        Dim G As New UsersGroupInfo(0, "001", "Reparto", "ALL")
        DB.SaveUsersGroup(G)
        AddUser("1", "Rossi", Group:=G)
        AddUser("2", "Bianchi", Active:=False)
        AddUser("3", "Zeta")
        Dim P As New UsersPanel
        Using Host(P)
            Assert.Equal({"1", "3"}, Listed(P.UsersListView))
            P.ShowToolStripComboBox.SelectedIndex = 2
            Assert.Equal({"2"}, Listed(P.UsersListView))
            P.ShowToolStripComboBox.SelectedIndex = 0
            P.GroupsToolStripComboBox.SelectedIndex = 2
            Assert.Equal({"1"}, Listed(P.UsersListView))
            P.GroupsToolStripComboBox.SelectedIndex = 1
            Assert.Equal({"2", "3"}, Listed(P.UsersListView))
            P.FilterToolStripTextBox.Text = "zet"
            WaitFor(Function() Not P.FilterTimer.Enabled)
            Assert.Equal({"3"}, Listed(P.UsersListView))
        End Using
    End Sub

    <Fact>
    Public Sub UsersPanel_FiltersByTextTypedInItsBoxOnTheMainWindow()
        Assert.True(TestEnv.StartProgram())
        MainModule.Config.AutoDetectAtStart = False : MainModule.Config.CheckUpdatesAtStartup = False
        AddUser("1", "Rossi") : AddUser("3", "Zeta")
        Using Main As MainForm = TestEnv.NewMainForm()
            Answering(Sub() Main.Show())
            Main.UsersToolStripButton.PerformClick()
            Dim P As UsersPanel = DirectCast(Main.CurrentPanel, UsersPanel)
            Dim Clicked As Control = P.PanelToolStrip.GetChildAtPoint(New Drawing.Point(P.ToolStripLabel2.Bounds.Right + 40, P.ToolStripLabel2.Bounds.Top + 5)) ' just after "Cerca:"
            Assert.Same(P.FilterToolStripTextBox.TextBox, Clicked)
            Clicked.Text = "zet" ' typed there
            WaitFor(Function() Not P.FilterTimer.Enabled)
            Assert.Equal({"3"}, Listed(P.UsersListView))
        End Using
        MainFrm = Nothing
    End Sub

    <Fact>
    Public Sub UserDialog_AddsAndEditsAUserWithAllItsFields()
        Assert.True(TestEnv.StartProgram())
        MainModule.Config.ShowAdvancedControls = True
        Dim G As New UsersGroupInfo(0, "001", "Reparto", "ALL")
        DB.SaveUsersGroup(G)
        Dim P As New UsersPanel
        Using Host(P)
            Answering(Sub() P.UserAddToolStripButton.PerformClick(),
                      Function(F) If(TypeOf F Is UserDialog, Sub()
                                                                  Dim D As UserDialog = CType(F, UserDialog)
                                                                  D.NameTextBox.Text = "Mario" : D.SurnameTextBox.Text = "Rossi" : D.RFIDTextBox.Text = "99"
                                                                  D.PasswordTextBox.Text = "12" : D.TypeComboBox.SelectedIndex = 1 : D.ExportCodeTextBox.Text = "E7"
                                                                  D.GroupComboBox.SelectedIndex = 1
                                                                  D.Tabs.SelectedTab = D.SmartphoneTabPage
                                                                  D.WebPasswordResetButton.PerformClick()
                                                                  D.WebPermissionsCheckedListBox.SetItemChecked(0, True)
                                                                  D.OKBtn.PerformClick()
                                                              End Sub, Nothing))
            Dim U As DBUserInfo = DB.GetAllUsers().Single
            Assert.Equal({"1", "Mario", "Rossi", "12", "E7"}, {U.Code, U.Name, U.Surname, U.Password, U.ExportCode})
            Assert.Equal(99UL, U.RFID)
            Assert.Equal(UserPrivileges.Administrator, U.Type)
            Assert.Equal(G.ID, U.Group.ID)
            Assert.True(U.Active AndAlso U.PermAccess)
            Assert.Equal(WebPasswordStatusEnum.PlainText, U.WebPasswordStatus)
            Assert.Equal({"1"}, Listed(P.UsersListView))
            Dim WebPassword As String = U.EncryptedPassword

            SelectOnly(P.UsersListView, "1")
            Answering(Sub() P.UserEditToolStripButton.PerformClick(),
                      Function(F) If(TypeOf F Is UserDialog, Sub()
                                                                  Dim D As UserDialog = CType(F, UserDialog)
                                                                  D.SurnameTextBox.Text = "Verdi" : D.ActiveCheckBox.Checked = False
                                                                  D.OKBtn.PerformClick()
                                                              End Sub, Nothing))
            U = DB.GetAllUsers().Single
            Assert.Equal({"Verdi", WebPassword}, {U.Surname, U.EncryptedPassword}) ' no reset: the web password is kept
            Assert.False(U.Active)
            Assert.Equal(G.ID, U.Group.ID)
            Assert.Equal(99UL, U.RFID)
        End Using
    End Sub

    <Fact>
    Public Sub UserDialog_RefusesACodeOrRFIDAlreadyInUse()
        Assert.True(TestEnv.StartProgram())
        Dim Rossi As DBUserInfo = AddUser("1", "Rossi")
        Rossi.RFID = 555
        Rossi.Type = UserPrivileges.Enroller ' a type the dialog's combo does not offer
        Rossi.Save()
        Using D As New UserDialog(DB.GetAllUsers())
            D.Show()
            D.CodeTextBox.Text = "1"
            D.SurnameTextBox.Text = "Bianchi"
            D.OKBtn.PerformClick()
            Assert.NotEqual("", D.ErrorProvider.GetError(D.CodeTextBox))
            D.CodeTextBox.Text = "2"
            D.RFIDTextBox.Text = "555"
            D.OKBtn.PerformClick()
            Assert.NotEqual("", D.ErrorProvider.GetError(D.RFIDTextBox))
            Assert.Equal(DialogResult.None, D.DialogResult)
            Assert.Equal(1, DB.GetAllUsers().Count)
        End Using
        Dim All As DBUsersList = DB.GetAllUsers()
        Using D As New UserDialog(All, All.Single)
            D.Show()
            TestEnv.ConfirmDialogs(Sub() D.OKBtn.PerformClick()) ' its own code and badge are no clash
            Assert.Equal(DialogResult.OK, D.DialogResult)
        End Using
        Assert.Equal(UserPrivileges.Enroller, DB.GetAllUsers().Single.Type)
    End Sub

    ' The dialog edits a clone: the clone's fingerprints are its own, the original's stay the original's
    <Fact>
    Public Sub UserClone_LeavesTheOriginalsFingerprintsAlone()
        Dim U As New DBUserInfo With {.Code = "1", .Surname = "Rossi"}
        U.Fingerprints.Add(U, New Byte() {1, 2, 3})
        Dim C As DBUserInfo = CType(U.Clone, DBUserInfo)
        Assert.Same(U, U.Fingerprints.Single.User)
        Assert.Same(C, C.Fingerprints.Single.User)
        Assert.Equal(New Byte() {1, 2, 3}, C.Fingerprints.Single.Fingerprint)
    End Sub

    <Fact>
    Public Sub ReadRFIDFromDevice_TakesTheBadgeFromTheTerminalsEvent()
        Using S As StandIn = Start("127.0.3.4")
            Using D As New ReadRFIDFromDeviceDialog
                Answering(Sub() Assert.Equal(DialogResult.OK, D.ShowDialog()),
                          Function(F) If(F Is D, Sub()
                                                     D.TermListView.Items(0).Selected = True
                                                     S.Command("rfid 7654321")
                                                 End Sub, Nothing))
                Assert.Equal(7654321UI, D.CodeRead)
            End Using
            Assert.Equal(Terms.Devices(0).URI, MainModule.Config.RFIDReceiveTermAddress)
        End Using
    End Sub

    <Fact>
    Public Sub UsersPanel_DeletesUsersWithTheirData()
        Assert.True(TestEnv.StartProgram())
        Dim U As DBUserInfo = AddUser("1", "Rossi")
        U.Fingerprints.Add(U, New Byte() {1, 2, 3})
        U.Save()
        AddUser("2", "Bianchi")
        DM.Execute("INSERT INTO Timbs (DateTime, User, UserCode, ReceiveDate) VALUES ('2024-01-15 08:00:00', " & U.ID & ", '1', '2024-01-15 09:00:00')")
        Dim P As New UsersPanel
        Using Host(P)
            SelectOnly(P.UsersListView, "1")
            Answering(Sub() P.UserRemoveToolStripButton.PerformClick())
            Assert.Equal({"2"}, Listed(P.UsersListView))
        End Using
        Assert.Equal({"2"}, DB.GetAllUsers().Select(Function(X) X.Code).ToArray)
        Assert.Equal(0L, CLng(DM.ExecuteScalar("SELECT (SELECT COUNT(*) FROM Timbs) + (SELECT COUNT(*) FROM Fingerprints)")))
    End Sub

    <Fact>
    Public Sub UsersPanel_DeactivatesActivatesAndDeletesFingerprints()
        Assert.True(TestEnv.StartProgram())
        Dim U As DBUserInfo = AddUser("1", "Rossi")
        U.Fingerprints.Add(U, New Byte() {1, 2, 3})
        U.Save()
        Dim P As New UsersPanel
        Using Host(P)
            P.ShowToolStripComboBox.SelectedIndex = 0
            SelectOnly(P.UsersListView, "1")
            P.DisattivaToolStripMenuItem.PerformClick()
            Assert.False(DB.GetAllUsers().Single.Active)
            SelectOnly(P.UsersListView, "1")
            P.AttivaToolStripMenuItem.PerformClick()
            Assert.True(DB.GetAllUsers().Single.Active)
            Answering(Sub() P.EliminaImpronteToolStripMenuItem.PerformClick())
            Assert.Equal(0, DB.GetAllUsers().Single.Fingerprints.Count)
        End Using
    End Sub

    ' A group needs a name: an emptied name box is refused and nothing is saved
    <Fact>
    Public Sub UsersGroups_AnEmptyNameIsRefused()
        Assert.True(TestEnv.StartProgram())
        Using ED As New UsersGroupEditDialog(DB.LoadUsersGroups())
            Answering(Sub() ED.Show())
            Answering(Sub()
                          ED.NameTextBox.Text = " "
                          ED.OKBtn.PerformClick()
                      End Sub)
            Assert.Empty(DB.LoadUsersGroups())
        End Using
    End Sub

    <Fact>
    Public Sub UsersGroups_AddEditDeleteAndSetTheGroupOfSelectedUsers()
        Using S As StandIn = Start("127.0.3.5")
            AddUser("1", "Rossi")
            AddUser("2", "Bianchi")
            Dim P As New UsersPanel
            Using Host(P)
                ' Groups dialog: add "Reparto" on terminal T1, add "Altro", rename the first, delete the second
                Answering(Sub() P.GroupsToolStripButton.PerformClick(),
                          Function(F)
                              If TypeOf F Is UsersGroupsDialog Then
                                  Dim GD As UsersGroupsDialog = CType(F, UsersGroupsDialog)
                                  Return Sub()
                                             GD.AddToolStripButton.PerformClick()
                                             GD.AddToolStripButton.PerformClick()
                                             SelectOnly(GD.UsersGroupsListView, "001")
                                             GD.EditToolStripButton.PerformClick()
                                             SelectOnly(GD.UsersGroupsListView, "002")
                                             GD.DeleteToolStripButton.PerformClick()
                                             GD.DialogResult = DialogResult.OK
                                         End Sub
                              ElseIf TypeOf F Is UsersGroupEditDialog Then
                                  Dim ED As UsersGroupEditDialog = CType(F, UsersGroupEditDialog)
                                  Return Sub()
                                             If ED.IsNew Then
                                                 ED.NameTextBox.Text = If(ED.CodeTextBox.Text = "001", "Reparto", "Altro")
                                                 ED.SelectedRadioButton.Checked = True
                                                 ED.TermsCheckedListBox.SetItemChecked(0, True)
                                             Else
                                                 ED.NameTextBox.Text = "Magazzino"
                                             End If
                                             ED.OKBtn.PerformClick()
                                         End Sub
                              End If
                              Return Nothing
                          End Function)
                Dim G As UsersGroupInfo = DB.LoadUsersGroups().Single
                Assert.Equal({"001", "Magazzino", CStr(Terms.Devices(0).Info.ID)}, {G.Code, G.Name, G.TermIDs})

                SelectOnly(P.UsersListView, "1", "2")
                P.UsersContextMenuStrip.Show(P.UsersListView, 1, 1)
                P.ImpostaGruppoToolStripMenuItem.ShowDropDown()
                P.ImpostaGruppoToolStripMenuItem.DropDownItems.Cast(Of ToolStripItem).First(Function(I) G.ID.Equals(I.Tag)).PerformClick()
                Assert.All(DB.GetAllUsers(), Sub(U) Assert.Equal(G.ID, U.Group.ID))
                SelectOnly(P.UsersListView, "2")
                P.SetGroupNoneToolStripMenuItem.PerformClick()
                Assert.Null(DB.GetAllUsers().GetByCode("2").Group)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Export_WritesTheUsersAndTheWorkCodesLists()
        Assert.True(TestEnv.StartProgram())
        AddUser("1", "Rossi")
        DM.Execute("INSERT INTO Workcodes (Code, Description) VALUES (4, 'Ferie')")
        Dim Dir As String = TestEnv.NewFolder()
        Dim UP As New UsersPanel
        Using Host(UP)
            Answering(Sub() UP.CSVExportToolStripButton.PerformClick(), Function(F) SaveAs(F, Path.Combine(Dir, "users.csv")))
        End Using
        Dim WP As New WorkcodesPanel
        Using Host(WP)
            Answering(Sub() WP.ExportToolStripButton.PerformClick(), Function(F) SaveAs(F, Path.Combine(Dir, "codes.csv")))
        End Using
        Assert.Contains("Rossi", File.ReadAllText(Path.Combine(Dir, "users.csv")))
        Assert.Contains("Ferie", File.ReadAllText(Path.Combine(Dir, "codes.csv")))
    End Sub
#End Region

#Region " Users and terminals "
    <Fact>
    Public Sub ReceiveUsers_CreatesOrUpdatesThemSkippingTheSuperuser()
        Using S As StandIn = Start("127.0.3.1")
            AddUser("1002", "Old")
            Dim P As New UsersPanel
            Using Host(P)
                Answering(Sub() P.ReceiveUsersFromDeviceToolStripButton.PerformClick(), AddressOf PickTerminal)
            End Using
            Dim Users As DBUsersList = DB.GetAllUsers()
            Assert.Equal({"1001", "1002", "1003"}, Users.Select(Function(U) U.Code).ToArray)
            Assert.Equal("Mario Rossi", Users.GetByCode("1001").Surname & " " & Users.GetByCode("1001").Name)
            Assert.Equal("Anna Bianchi", Users.GetByCode("1002").Surname & " " & Users.GetByCode("1002").Name)
            Assert.Equal(1234567UL, Users.GetByCode("1001").RFID)
            Assert.Equal(1, Users.GetByCode("1001").Fingerprints.Count)
            Assert.False(Users.GetByCode("1003").Active)
        End Using
    End Sub

    <Fact>
    Public Sub SendUsers_WritesUsersAndFingerprintsDeletesTheOthersAndKeepsTheSuperuser()
        Using S As StandIn = Start("127.0.3.2")
            AddUser("1001", "Rossi")
            AddUser("1002", "Bianchi", Active:=False)
            Dim Neri As New DBUserInfo With {.Active = True, .Code = "2001", .Name = "Gino", .Surname = "Neri", .Password = "55"}
            Neri.Fingerprints.Add(Neri, New Byte() {1, 2, 3, 4, 5, 6, 7, 8})
            Neri.Save()
            Dim P As New UsersPanel
            Using Host(P)
                Answering(Sub() P.UpdateDevicesToolStripButton.PerformClick(), AddressOf PickTerminal)
            End Using
            Dim OnTerm As UsersList = OnTerminal(S.Address, Function(T)
                                                                 T.ReadUsers()
                                                                 T.ReadFingerprints()
                                                                 Return T.Users
                                                             End Function)
            Assert.Equal({"1001", "2001", "677789"}, OnTerm.Cast(Of UserInfo).Select(Function(U) U.Code).OrderBy(Function(C) C).ToArray)
            Assert.Equal("Rossi N1001", OnTerm.ItemByCode("1001").Name)
            Assert.Equal(0UL, OnTerm.ItemByCode("1001").Card)
            Assert.Equal("55", OnTerm.ItemByCode("2001").Password)
            Assert.Equal(New Byte() {1, 2, 3, 4, 5, 6, 7, 8}, OnTerm.ItemByCode("2001").GetFingerprints().Single.Template)
            Assert.Equal(1, CInt(OnTerm.ItemByCode("677789").Index)) ' the superuser, never deleted
            Assert.Equal(UserPrivileges.SuperUser, OnTerm.ItemByCode("677789").Privilege)
        End Using
    End Sub

    <Fact>
    Public Sub SendSingleUser_WritesOrDeletesOnlyThatUser()
        Using S As StandIn = Start("127.0.3.3")
            Answering(Sub() Functions.InviaUtenti(False, False, AddUser("2001", "Neri")))
            Assert.Equal({"1001", "1002", "1003", "2001", "677789"}, TermUserCodes(S.Address))
            Answering(Sub() Functions.InviaUtenti(False, False, AddUser("1002", "Bianchi", Active:=False)))
            Assert.Equal({"1001", "1003", "2001", "677789"}, TermUserCodes(S.Address))
        End Using
    End Sub

    <Fact>
    Public Sub PenDrive_WritesUserDatAndTheTemplateFile()
        Assert.True(TestEnv.StartProgram())
        Dim U As DBUserInfo = AddUser("1001", "Rossi")
        U.Fingerprints.Add(U, New Byte() {9, 8, 7})
        U.Save()
        AddUser("1002", "Bianchi", Active:=False)
        Dim Dir As String = TestEnv.NewFolder()
        Dim ToFolder As Func(Of Form, Action) = Function(F)
                                                    Dim D As Object = F.GetType.GetField("owner", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)?.GetValue(F)
                                                    If Not TypeOf D Is FolderBrowserDialog Then Return Nothing
                                                    CType(D, FolderBrowserDialog).SelectedPath = Dir
                                                    Return Sub() F.DialogResult = DialogResult.OK
                                                End Function
        Dim P As New UsersPanel
        Using Host(P)
            Answering(Sub() P.CaricaSuPendriveToolStripButton.PerformClick(), ToFolder)
            Dim Buf As Byte() = File.ReadAllBytes(Path.Combine(Dir, "user.dat"))
            Dim Records = Enumerable.Range(0, Buf.Length \ 72).Select(Function(I) New UserInfo(Buf, I * 72, UsersRecordFormat.Long)).ToList
            Assert.Equal({"677789", "67778", "262899", "1001"}, Records.Select(Function(R) R.Code).ToArray)
            Assert.Equal({"1", "2", "3", "4"}, Records.Select(Function(R) CStr(R.Index)).ToArray)
            Assert.Equal(New Byte() {9, 0, 4, 0, 0, 1, 9, 8, 7}, File.ReadAllBytes(Path.Combine(Dir, "template.fp10.1")))

            U.Fingerprints.Clear()
            U.Save()
            Answering(Sub() P.CaricaSuPendriveToolStripButton.PerformClick(), ToFolder)
            Assert.False(File.Exists(Path.Combine(Dir, "template.fp10.1")))
        End Using
    End Sub

    <Fact>
    Public Sub PenDrive_LeavesOutTheFingerprintsOfAUserWhoseCodeTheFileCannotHold()
        Assert.True(TestEnv.StartProgram())
        Dim LongCode As DBUserInfo = AddUser("1234567890", "Lunghi")
        LongCode.Fingerprints.Add(LongCode, New Byte() {1, 2})
        LongCode.Save()
        Dim U As DBUserInfo = AddUser("2001", "Rossi")
        U.Fingerprints.Add(U, New Byte() {9, 8, 7})
        U.Save()
        Dim Dir As String = TestEnv.NewFolder()
        Dim ToFolder As Func(Of Form, Action) = Function(F)
                                                    Dim D As Object = F.GetType.GetField("owner", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)?.GetValue(F)
                                                    If Not TypeOf D Is FolderBrowserDialog Then Return Nothing
                                                    CType(D, FolderBrowserDialog).SelectedPath = Dir
                                                    Return Sub() F.DialogResult = DialogResult.OK
                                                End Function
        Dim P As New UsersPanel
        Using Host(P)
            Answering(Sub() P.CaricaSuPendriveToolStripButton.PerformClick(), ToFolder)
        End Using
        Assert.Equal(New Byte() {9, 0, 4, 0, 0, 1, 9, 8, 7}, File.ReadAllBytes(Path.Combine(Dir, "template.fp10.1")))
    End Sub

    <Fact>
    Public Sub FingerEnroll_EnrolsFromTheReaderAndTheListSavesIt()
        Assert.True(TestEnv.StartProgram())
        MainModule.Config.ShowAdvancedControls = True
        AddUser("1", "Rossi")
        Dim P As New UsersPanel
        Using Host(P)
            Assert.True(P.MemorizzaDaLettoreUSBToolStripMenuItem.Available)
            SelectOnly(P.UsersListView, "1")
            Answering(Sub() P.MemorizzaDaLettoreUSBToolStripMenuItem.PerformClick(),
                      Function(F) If(TypeOf F Is FingerEnroll, Sub()
                                                                    Dim E As FingerEnroll = CType(F, FingerEnroll)
                                                                    E.AcquireButton.PerformClick()
                                                                    E.AcquireButton.PerformClick()
                                                                    E.CloseBtn.PerformClick()
                                                                End Sub, Nothing))
        End Using
        Dim Fps As DBFingerprintList = DB.GetAllUsers().Single.Fingerprints
        Assert.Equal({0, 1}, Fps.Select(Function(F) CInt(F.FingerIndex)).ToArray)
        Assert.Equal(FingerprintReader.UsbReader.TemplateSize, Fps(Fps.First.ID).Fingerprint.Length)

        Using D As New FingerInstallDialog(New Exception("no driver"))
            D.Show()
            Assert.NotEqual("", D.ProceduraRichTextBox.Text.Trim)
        End Using
    End Sub
#End Region

#Region " Work codes "
    <Fact>
    Public Sub WorkcodesPanel_ListsAddsEditsDeactivatesAndDeletes()
        Assert.True(TestEnv.StartProgram())
        DM.Execute("INSERT INTO Workcodes (Code, Description, Active) VALUES (1, 'Ordinario', 1), (2, 'Trasferta', 0)")
        Dim P As New WorkcodesPanel
        Using Host(P)
            Assert.Equal({"1"}, Listed(P.WorkcodesListView))
            P.ShowToolStripComboBox.SelectedIndex = 0
            Assert.Equal({"1", "2"}, Listed(P.WorkcodesListView))

            Dim Proposed As String = Nothing
            Answering(Sub() P.WKAddToolStripButton.PerformClick(),
                      Function(F) If(TypeOf F Is WorkcodeDialog, Sub()
                                                                      Dim D As WorkcodeDialog = CType(F, WorkcodeDialog)
                                                                      Proposed = D.CodeTextBox.Text
                                                                      D.DescrTextBox.Text = "Ferie"
                                                                      D.OKBtn.PerformClick()
                                                                  End Sub, Nothing))
            Assert.Equal("3", Proposed)
            SelectOnly(P.WorkcodesListView, "3")
            Answering(Sub() P.WKEditToolStripButton.PerformClick(),
                      Function(F) If(TypeOf F Is WorkcodeDialog, Sub()
                                                                      CType(F, WorkcodeDialog).CodeTextBox.Text = "30"
                                                                      CType(F, WorkcodeDialog).OKBtn.PerformClick()
                                                                  End Sub, Nothing))
            Assert.Equal("Ferie", CStr(DM.ExecuteScalar("SELECT Description FROM Workcodes WHERE Code = 30")))
            SelectOnly(P.WorkcodesListView, "30")
            P.DisattivaToolStripMenuItem.PerformClick()
            Assert.Equal(0L, CLng(DM.ExecuteScalar("SELECT Active FROM Workcodes WHERE Code = 30")))
            Answering(Sub() P.WKRemoveToolStripButton.PerformClick())
            Assert.Equal({"1", "2"}, Listed(P.WorkcodesListView))
        End Using
        Assert.Equal(2L, CLng(DM.ExecuteScalar("SELECT COUNT(*) FROM Workcodes")))
    End Sub

    <Fact>
    Public Sub WorkcodesPanel_KeepsTheNumberAndTheRowOfACodeInUse()
        Assert.True(TestEnv.StartProgram())
        DM.Execute("INSERT INTO Workcodes (Code, Description) VALUES (0, 'Nessuno'), (5, 'Usato'), (6, 'Libero')")
        DM.Execute("INSERT INTO Timbs (DateTime, User, WorkCode, ReceiveDate) VALUES ('2024-01-15 08:00:00', 1, 5, '2024-01-15 09:00:00')")
        Dim P As New WorkcodesPanel
        Using Host(P)
            For Each Code As String In {"5", "0"}
                SelectOnly(P.WorkcodesListView, Code)
                Answering(Sub() P.WKEditToolStripButton.PerformClick(),
                          Function(F) If(TypeOf F Is WorkcodeDialog, Sub()
                                                                          CType(F, WorkcodeDialog).CodeTextBox.Text = "50"
                                                                          CType(F, WorkcodeDialog).OKBtn.PerformClick()
                                                                      End Sub, Nothing))
            Next
            SelectOnly(P.WorkcodesListView, "5", "6")
            Answering(Sub() P.WKRemoveToolStripButton.PerformClick())
        End Using
        Dim Codes As Object() = DM.GetDataTable("SELECT Code FROM Workcodes ORDER BY Code").Rows.Cast(Of DataRow).Select(Function(R) R(0)).ToArray
        Assert.Equal(New Object() {0L, 5L}, Codes)

        Assert.True(WorkCodeInfo.CheckCode("0") AndAlso WorkCodeInfo.CheckCode("99999999"))
        Assert.False(WorkCodeInfo.CheckCode("-1") OrElse WorkCodeInfo.CheckCode("100000000") OrElse WorkCodeInfo.CheckCode("A1") OrElse WorkCodeInfo.CheckCode(" "))
    End Sub

    <Fact>
    Public Sub SendWorkcodes_ClearsTheTerminalAndWritesTheActiveCodes()
        Using S As StandIn = Start("127.0.3.6")
            DM.Execute("INSERT INTO Workcodes (Code, Description, Active) VALUES (5, 'Ferie', 1), (6, 'Malattia', 0)")
            Dim P As New WorkcodesPanel
            Using Host(P)
                Answering(Sub() P.UpdateDevicesToolStripButton.PerformClick())
            End Using
            Dim OnTerm As WorkCodesList = OnTerminal(S.Address, Function(T) T.GetAllWorkcodes())
            Assert.Equal({"5 Ferie"}, OnTerm.Cast(Of WorkCodeInfo).Select(Function(W) W.Code & " " & W.Description).ToArray)
        End Using
    End Sub

    <Fact>
    Public Sub ReceiveWorkcodes_InsertsOrReplacesThemAsActive()
        Using S As StandIn = Start("127.0.3.7")
            DM.Execute("INSERT INTO Workcodes (Code, Description, Active) VALUES (1, 'Vecchio', 0), (9, 'Mio', 1)")
            Dim P As New WorkcodesPanel
            Using Host(P)
                Answering(Sub() P.ReceiveFromDeviceToolStripButton.PerformClick(), AddressOf PickTerminal)
                Assert.Equal({"1", "2", "9"}, Listed(P.WorkcodesListView))
            End Using
            Dim Rows As String() = DM.GetDataTable("SELECT * FROM Workcodes ORDER BY Code").Rows.Cast(Of DataRow).Select(Function(R) CStr(R("Code") & " " & R("Description") & " " & CBool(R("Active")))).ToArray
            Assert.Equal({"1 Ordinario True", "2 Trasferta True", "9 Mio True"}, Rows)
        End Using
    End Sub
#End Region

End Class
