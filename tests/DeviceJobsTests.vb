Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports ZENMEFEN.PELLERIACom
Imports ZENMEFEN.ZLib
Imports ZENMEFEN.WinForms.ZLib

''' <summary>Device jobs of the main window against terminal stand-ins on 127.0.1.1-50</summary>
Public Class DeviceJobsTests
    Implements IDisposable

    Private ReadOnly Folder As String = TestEnv.NewFolder()
    Private ReadOnly Stands As New List(Of StandIn)
    Private Main As MainForm

    Public Sub New()
        Assert.True(TestEnv.StartProgram(Folder))
        MainModule.Config.AutoDetectAtStart = False
        MainModule.Config.AutoDetectPenDrive = False
        MainModule.Config.CheckUpdatesAtStartup = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Main IsNot Nothing Then ZENMEFEN.PELLERIACom.My.MyProject.Forms.MainForm = Nothing
        MainFrm = Nothing
        DiscoveredDevices = Nothing
        Environment.SetEnvironmentVariable("ZTERM_DISCOVERY_ADDRESS", "127.0.0.1")
        Environment.SetEnvironmentVariable("ARPLOOKUP_TABLE", Nothing)
        Stands.ForEach(Sub(S) S.Dispose())
    End Sub

    ''' <summary>A stand-in on Address, its seed's options set by Options ("Key=Value")</summary>
    Private Function Stand(ByVal Address As String, ParamArray Options As String()) As StandIn
        Dim Seed As String = StandIn.DefaultSeed
        For Each O As String In Options
            Dim Section As String = If(O.StartsWith("Clock="), "[Device]", "[Options]")
            Seed = Text.RegularExpressions.Regex.Replace(Seed, "(?m)^" & O.Split("="c)(0) & "=.*$", "").Replace(Section, Section & vbLf & O)
        Next
        Stands.Add(New StandIn(Address, Seed))
        Return Stands.Last
    End Function

    ''' <summary>A Devices row, loaded as the program's start loads it</summary>
    Private Function Row(ByVal URI As String, Optional ByVal MAC As String = Nothing) As ZTerm
        DM.Execute("INSERT INTO Devices (URI, Name, Code, Active, MACAddress) VALUES (@URI, 'T', '1', 1, @MAC)",
                   DM.CreateParameter("@URI", DbType.String, URI), DM.CreateParameter("@MAC", DbType.String, MAC))
        DB.LoadTerms()
        Return Terms.Devices.Last
    End Function

    ''' <summary>The main window, shown; Term (if given) selected in its list</summary>
    Private Sub OpenMain(Optional ByVal Term As ZTerm = Nothing)
        Main = ZENMEFEN.PELLERIACom.My.MyProject.Forms.MainForm ' the default instance, as the program's (DB.LoadTerms clears its list)
        Main.BaseRegKey = "Software\PELLERIACom\MainFormInfo" ' no entry assembly in the test domain
        Main.LoadingState = MainForm.LoadingStateEnum.WaitingTimerLoad ' no splash screen: as the program's MainForm_Loaded sets it
        Drive(Sub() Main.Show())
        If Term IsNot Nothing Then Main.GetTermLVI(Term).Selected = True
    End Sub

    ''' <summary>Runs Action; each modal window goes to Answer (True = handled), else it is closed with Yes or OK</summary>
    Private Sub Drive(ByVal Action As Action, Optional ByVal Answer As Func(Of Form, Boolean) = Nothing)
        Using T As New Timer With {.Interval = 200}
            AddHandler T.Tick, Sub()
                                   For Each F As Form In Application.OpenForms.Cast(Of Form).Where(Function(X) X.Modal).ToList
                                       If Clicked.Contains(F) Then
                                           F.DialogResult = DialogResult.Cancel ' its click did not close it
                                       ElseIf Answer Is Nothing OrElse Not Answer(F) Then
                                           F.DialogResult = If(Controls(Of Button)(F).Any(Function(B) B.Text = "Yes"), DialogResult.Yes, DialogResult.OK)
                                       End If
                                   Next
                               End Sub
            T.Start()
            Action()
        End Using
    End Sub

    Private Shared Function Controls(Of T As Control)(ByVal Parent As Control) As IEnumerable(Of T)
        Return Parent.Controls.Cast(Of Control).SelectMany(Function(C) Controls(Of T)(C).Concat(If(TypeOf C Is T, {DirectCast(C, T)}, {})))
    End Function

    Private Shared Function Find(Of T As Control)(ByVal F As Form, ByVal Name As String) As T
        Return DirectCast(F.Controls.Find(Name, True)(0), T)
    End Function

    Private Shared Sub WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Integer = 15)
        Dim Limit As Date = Now.AddSeconds(Seconds)
        Do Until Condition() OrElse Now > Limit
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Assert.True(Condition())
    End Sub

    ''' <summary>Errors the program reported (its log)</summary>
    Private Function Errors() As String
        OpLog.Close()
        Return String.Join(vbLf, Directory.GetFiles(Path.Combine(Folder, "Log")).SelectMany(Function(F) File.ReadAllLines(F)).Where(Function(L) L.Contains("[Error") OrElse L.StartsWith("Message:")))
    End Function

    ''' <summary>An option of the stand-in, read over a connection of its own</summary>
    Private Shared Function Probe(ByVal Address As String, ByVal Key As String) As String
        Using P As ZTerm = ZTermFactory.Create("UDP://" & Address)
            ' The stand-in takes a moment to reopen on a changed port
            For I As Integer = 1 To 10
                If P.Connect(0) = ConnectResult.OK Then Exit For
                Threading.Thread.Sleep(300)
            Next
            Assert.True(P.Connected)
            Try
                Return P.ReadConfig(Key)
            Finally
                P.Disconnect()
            End Try
        End Using
    End Function

    Private Shared Function DBValue(ByVal Column As String, ByVal Term As ZTerm) As Object
        Return DM.ExecuteScalar("SELECT " & Column & " FROM Devices WHERE ID = " & Term.Info.ID)
    End Function

    ' 1. Discovery: at start, then from the add-device dialog's search; each found terminal connected, ID set, saved, listed with its model image
    <Fact>
    Public Sub Discovery_AtStartAndFromTheAddDialog()
        Environment.SetEnvironmentVariable("ZTERM_DISCOVERY_ADDRESS", Stand("127.0.1.1").Address)
        MainModule.Config.AutoDetectAtStart = True
        Drive(Sub()
                  OpenMain()
                  WaitFor(Function() Terms.Devices.Count = 1)
              End Sub, Function(F) TypeOf F Is DevicesDialog AndAlso Click(F, "OKBtn"))
        Dim T As ZTerm = Terms.Devices(0)
        Assert.Equal("ZSTUB000001", CStr(DBValue("SerialNumber", T)))
        Assert.False(String.IsNullOrEmpty(Probe("127.0.1.1", "C_InstallationID")))
        Assert.True(Main.TermsImageList.Images.ContainsKey(Main.GetTermLVI(T).ImageKey))

        Environment.SetEnvironmentVariable("ZTERM_DISCOVERY_ADDRESS", Stand("127.0.1.2", "~SerialNumber=ZSTUB000002", "DeviceID=2").Address)
        Drive(Sub() Main.AddDeviceToolStripButton.PerformClick(),
              Function(F)
                  If Not TypeOf F Is DevicesDialog Then Return False
                  Dim Search As Button = Find(Of Button)(F, "SearchBtn")
                  If F.Tag Is Nothing Then F.Tag = "searching" : Search.PerformClick() : Return True
                  If Search.Enabled AndAlso Find(Of ListView)(F, "DevicesListView").Items.Count > 0 Then DirectCast(F, DevicesDialog).CheckAll() : Click(F, "OKBtn")
                  Return True
              End Function)
        Assert.Equal({"UDP://127.0.1.1", "UDP://127.0.1.2"}, DM.GetDataTable("SELECT URI FROM Devices ORDER BY ID").Rows.Cast(Of DataRow).Select(Function(R) CStr(R(0))))
        Assert.NotNull(Main.GetTermLVI(Terms.Devices(1)))
        Assert.Equal("", Errors())
    End Sub

    ''' <summary>Clicks after the timer's tick (Mono's timer does not tick again inside its own handler)</summary>
    Private ReadOnly Clicked As New HashSet(Of Form)
    Private Function Click(ByVal F As Form, ByVal Name As String) As Boolean
        Clicked.Add(F)
        F.BeginInvoke(New Action(AddressOf Find(Of Button)(F, Name).PerformClick))
        Return True
    End Function

    ' 2. Add a terminal by its address (add-device dialog)
    <Fact>
    Public Sub Add_ByAddress()
        Stand("127.0.1.3")
        OpenMain()
        Drive(Sub() Main.AddDeviceToolStripButton.PerformClick(),
              Function(F)
                  If Not TypeOf F Is DevicesDialog Then Return False
                  Find(Of TextBox)(F, "AddressTextBox").Text = "127.0.1.3"
                  Click(F, "AddAddressBtn")
                  Return Click(F, "OKBtn")
              End Function)
        Assert.Equal(1L, CLng(DM.ExecuteScalar("SELECT COUNT(*) FROM Devices WHERE URI = 'UDP://127.0.1.3' AND SerialNumber = 'ZSTUB000001'")))
        Assert.Equal(1, Terms.Devices.Count)
        Assert.Equal("", Errors())
    End Sub

    ' 2. An empty address is refused in the add-device dialog
    <Fact>
    Public Sub Add_EmptyAddressIsRefused()
        OpenMain()
        Dim Listed As Integer = -1
        Drive(Sub() Main.AddDeviceToolStripButton.PerformClick(),
              Function(F)
                  If Not TypeOf F Is DevicesDialog Then Return False
                  If F.Tag IsNot Nothing Then Listed = Find(Of ListView)(F, "DevicesListView").Items.Count : F.DialogResult = DialogResult.Cancel : Return True
                  F.Tag = "added"
                  F.BeginInvoke(New Action(AddressOf Find(Of Button)(F, "AddAddressBtn").PerformClick))
                  Return True
              End Function)
        Assert.Equal(0, Listed)
    End Sub

    ' 2. Remove a terminal that has punches: two confirmations, the punches stay without their terminal
    <Fact>
    Public Sub Remove_KeepsThePunches()
        Dim T As ZTerm = Row("UDP://127.0.1.49")
        DM.Execute("INSERT INTO Timbs (Device, DateTime, User, ReceiveDate) VALUES (" & T.Info.ID & ", '2024-01-15 08:00:00', 0, '2024-01-15 09:00:00')")
        OpenMain(T)
        Drive(Sub() Main.RemoveDeviceToolStripButton.PerformClick())
        Assert.Empty(Terms.Devices)
        Assert.Equal(0L, CLng(DM.ExecuteScalar("SELECT COUNT(*) FROM Devices")))
        Assert.Equal(1L, CLng(DM.ExecuteScalar("SELECT COUNT(*) FROM Timbs WHERE Device IS NULL")))
        Assert.Equal(0, Main.TermsListView.Items.Count)
        Assert.Equal("", Errors())
    End Sub

    ' 2. Rename (the list's label edit): name written to the terminal and the database
    <Fact>
    Public Sub Rename_WritesTheTerminalAndTheDatabase()
        Stand("127.0.1.4")
        Dim T As ZTerm = Row("UDP://127.0.1.4")
        OpenMain(T)
        Assert.True(Main.SetName(T, "Magazzino"))
        Assert.Equal("Magazzino", Probe("127.0.1.4", "PWName"))
        Assert.Equal("Magazzino", CStr(DBValue("Name", T)))
    End Sub

    ' 2. Rename ended with Enter (the list's label edit): the typed name is stored without a line break
    <Fact>
    Public Sub Rename_WithEnter_StoresTheTypedName()
        Stand("127.0.1.16")
        Dim T As ZTerm = Row("UDP://127.0.1.16")
        OpenMain(T)
        ' The label as Mono's edit box hands it over when Enter ends the edit
        GetType(ListView).GetMethod("OnAfterLabelEdit", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Main.TermsListView, {New LabelEditEventArgs(Main.GetTermLVI(T).Index, "Ingresso Nord" & vbLf)})
        Assert.Equal("Ingresso Nord", Probe("127.0.1.16", "PWName"))
        Assert.Equal("Ingresso Nord", CStr(DBValue("Name", T)))
    End Sub

    ' 2. Info panel: identity, MAC and memory use read from the terminal
    <Fact>
    Public Sub InfoPanel_ShowsIdentityMACAndMemory()
        Stand("127.0.1.5")
        Dim T As ZTerm = Row("UDP://127.0.1.5")
        OpenMain(T)
        Dim P As TermInfoPanel = DirectCast(Main.CurrentPanel, TermInfoPanel)
        Drive(Sub()
                  P.RefreshTermInfo()
                  WaitFor(Function() P.UsersDetailLabel.Text <> "")
              End Sub)
        Assert.Equal("ZSTUB000001", P.SerialNumberTextBox.Text)
        Assert.Equal("001761000001", P.MACAddressTextBox.Text)
        Assert.Equal("001761000001", CStr(DBValue("MACAddress", T)))
        Assert.Equal(4, P.UsersProgressBar.Value)
        Assert.Equal(3000, P.UsersProgressBar.Maximum)
        Assert.Equal(4, P.TimbsProgressBar.Value)
        Assert.Equal("", Errors())
    End Sub

    ' 3. Configuration dialog: options read, changed ones written, TCP switch, export settings from the templates, saved
    <Fact>
    Public Sub ConfigDialog_WritesChangesAndSaves()
        Stand("127.0.1.6", "SecondiAzzeramentoLCD=30")
        Dim T As ZTerm = Row("UDP://127.0.1.6")
        OpenMain(T)
        Dim Template As String = Nothing, KeyBeep As Boolean
        Drive(Sub() Main.ConfiguraToolStripMenuItem.PerformClick(),
              Function(F)
                  Dim Dlg As TermConfigDialog = TryCast(F, TermConfigDialog)
                  If Dlg Is Nothing Then Return False
                  If CBool(GetType(TermConfigDialog).GetField("Loading", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Dlg)) Then Return True
                  KeyBeep = Dlg.KeyBeepCheckBox.Checked
                  Dlg.TermNameTextBox.Text = "Uscita"
                  Dlg.VolumeComboBox.SelectedIndex = 0
                  Dlg.TCPRadioButton.Checked = True
                  Dlg.TimbExportCheckBox.Checked = True
                  Dlg.ExportFilenameTextBox.Text = "timbs{year}.txt"
                  Dlg.RecordFormatTemplatesComboBox.SelectedIndex = 1
                  Template = Dlg.RecordFormatTextBox.Text
                  Return Click(Dlg, "OKBtn")
              End Function)
        Assert.True(KeyBeep)
        Assert.Equal("Uscita", Probe("127.0.1.6", "PWName"))
        Assert.Equal("50", Probe("127.0.1.6", "VOLUME"))
        Dim Term As ZTerm = Terms.Devices.Single
        Assert.IsType(Of ZTermTCP)(Term)
        Assert.Equal("TCP://127.0.1.6", CStr(DBValue("URI", Term)))
        Assert.Equal("timbs{year}.txt", CStr(DBValue("ExportFilename", Term)))
        Assert.Equal("{UserCode};{DateTime:dd/MM/yyyy};{DateTime:HH:mm};{AutoSense:[E;U]}", Template)
        Assert.Equal(Template, CStr(DBValue("ExportRecordFormat", Term)))
        Assert.Same(Term, Main.TermsListView.Items(0).Tag)
        Assert.Equal("", Errors())
    End Sub

    ''' <summary>Closes the configuration dialog with OK once it has loaded</summary>
    Private Function ConfigOK(ByVal F As Form) As Boolean
        If Not TypeOf F Is TermConfigDialog Then Return False
        If CBool(GetType(TermConfigDialog).GetField("Loading", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F)) Then Return True
        Return Click(F, "OKBtn")
    End Function

    ' 3. A terminal without the program's custom ID keeps its own ID through Configura... and the download
    <Fact>
    Public Sub ConfigDialog_KeepsTheTerminalID()
        Stand("127.0.1.14")
        OpenMain(Row("UDP://127.0.1.14"))
        Drive(Sub() Main.ConfiguraToolStripMenuItem.PerformClick(), AddressOf ConfigOK)
        Drive(Sub() Functions.ScaricoTimbrature(False, True, TriState.False, "test"))
        Assert.Equal("1", Probe("127.0.1.14", "DeviceID"))
        Assert.Equal("1", Probe("127.0.1.14", "C_ID"))
        Assert.Equal(4L, CLng(DM.ExecuteScalar("SELECT COUNT(*) FROM Timbs")))
        Assert.Equal("", Errors())
    End Sub

    ' 3. Configuration dialog on a terminal answering an empty display standby: it loads whole and OK keeps the values
    <Fact>
    Public Sub ConfigDialog_EmptyStandbyKeepsTheValues()
        Stand("127.0.1.15", "SecondiAzzeramentoLCD=")
        Row("UDP://127.0.1.15")
        DM.Execute("UPDATE Devices SET DiscardTimbs = 1")
        DB.LoadTerms()
        OpenMain(Terms.Devices.Single)
        Drive(Sub() Main.ConfiguraToolStripMenuItem.PerformClick(), AddressOf ConfigOK)
        Assert.True(CBool(DM.ExecuteScalar("SELECT DiscardTimbs FROM Devices")))
        Assert.Equal("", Errors())
    End Sub

    ' 4. IP address dialog: the terminal's network options written (ports, mask), the address saved; a new address that answers is refused
    <Fact>
    Public Sub IPAddressChange_WritesTheNetworkOptions()
        Stand("127.0.1.7")
        Dim T As ZTerm = Row("UDP://127.0.1.7")
        OpenMain(T)
        Dim NewIP As String = "127.0.1.7"
        Dim Answer As Func(Of Form, Boolean) = Function(F)
                                                   If Not TypeOf F Is IPAddressChangeDialog Then Return False
                                                   Find(Of TextBox)(F, "IPAddressTextbox").Text = NewIP
                                                   Find(Of TextBox)(F, "SubnetMaskTextBox").Text = "255.255.0.0"
                                                   Find(Of NumericUpDown)(F, "UDPPortNumericUpDown").Value = 4371
                                                   Find(Of NumericUpDown)(F, "TCPPortNumericUpDown").Value = 4371
                                                   Return Click(F, "OKBtn")
                                               End Function
        NewIP = "127.0.1.8" ' answers (loopback): taken
        Drive(Sub() Main.ModificaIndirizzoIPToolStripMenuItem.PerformClick(), Answer)
        Assert.Equal("UDP://127.0.1.7", CStr(DBValue("URI", T)))
        Assert.Contains("127.0.1.8", Errors())

        NewIP = "127.0.1.7"
        Drive(Sub() Main.ModificaIndirizzoIPToolStripMenuItem.PerformClick(), Answer)
        Assert.Equal("UDP://127.0.1.7:4371", CStr(DBValue("URI", T)))
        Assert.Equal("255.255.0.0", Probe("127.0.1.7:4371", "NetMask"))
    End Sub

    ' 4. Address detected again: discovery finds the terminal's MAC (ARP stand-in) at a new address
    <Fact>
    Public Sub DetectIPAddress_FindsTheTerminalByItsMAC()
        Stand("127.0.1.9", "MAC=00:17:61:00:00:09")
        Dim Arp As String = Path.Combine(Folder, "arp")
        File.WriteAllText(Arp, "IP address       HW type     Flags       HW address            Mask     Device" & vbLf &
                               "127.0.1.9        0x1         0x2         00:17:61:00:00:09     *        lo" & vbLf)
        Environment.SetEnvironmentVariable("ARPLOOKUP_TABLE", Arp)
        Environment.SetEnvironmentVariable("ZTERM_DISCOVERY_ADDRESS", "127.0.1.9")
        Dim T As ZTerm = Row("UDP://127.0.1.10", "00-17-61-00-00-09")
        OpenMain(T)
        Drive(Sub() Main.DetectIPAddressToolStripMenuItem.PerformClick())
        Assert.Equal("UDP://127.0.1.9", CStr(DBValue("URI", T)))
        Assert.Equal("", Errors())
    End Sub

    ' 5. Activate / deactivate, debug log on / off
    <Fact>
    Public Sub ActivateAndDebugLog_AreStored()
        Dim T As ZTerm = Row("UDP://127.0.1.49")
        OpenMain(T)
        Main.InactiveShowCheckBox.Checked = True
        Main.DisattivaToolStripMenuItem.PerformClick()
        Assert.False(CBool(DBValue("Active", T)))
        Main.AttivaToolStripMenuItem.PerformClick()
        Assert.True(CBool(DBValue("Active", T)))
        Main.AttivaDisattivaRegistrazioneDebugToolStripMenuItem.PerformClick()
        Assert.True(CBool(DBValue("DebugMode", T)))
        Assert.EndsWith("-DBG", Main.GetTermLVI(T).ImageKey)
        Main.AttivaDisattivaRegistrazioneDebugToolStripMenuItem.PerformClick()
        Assert.False(CBool(DBValue("DebugMode", T)))
        Assert.False(T.IsLogActive)
    End Sub

    ' 5. Play a sound; clear the installation ID
    <Fact>
    Public Sub SoundAndClearInstallationID()
        Stand("127.0.1.11")
        Dim T As ZTerm = Row("UDP://127.0.1.11")
        OpenMain(T)
        Drive(Sub() Main.EmettiSuonoToolStripMenuItem.PerformClick())
        Assert.Equal(ConnectResult.OK, T.Connect(0))
        Functions.SetInstallationID(T)
        T.Disconnect()
        Assert.NotEqual("", Probe("127.0.1.11", "C_InstallationID"))
        Drive(Sub() Main.CancellaIDInstallazioneToolStripMenuItem.PerformClick())
        Assert.Equal("", Probe("127.0.1.11", "C_InstallationID"))
        Assert.Equal("", Errors())
    End Sub

    ' 5. Clock and daylight-saving rules to all active terminals
    <Fact>
    Public Sub SynchronizeAll_SetsTheClockAndTheDaylightRules()
        Dim S As StandIn = Stand("127.0.1.12", "Clock=2020-03-01 10:00:00")
        Row("UDP://127.0.1.12")
        OpenMain()
        Drive(Sub() Main.SynchroToolStripButton.PerformClick())
        Assert.Equal(CStr(Now.Year), Probe("127.0.1.12", "C_LastDaylightYear"))
        S.Command("punch 1001")
        Using P As ZTerm = ZTermFactory.Create("UDP://127.0.1.12")
            Assert.Equal(ConnectResult.OK, P.Connect(0))
            Assert.True(Math.Abs((P.ReadAttendanceLog(False).Last.DateTime - Now).TotalMinutes) < 2)
            P.Disconnect()
        End Using
        Assert.Equal("", Errors())
    End Sub

    ' 5. Full user registry queued for a push terminal: only Devices.PushCommands is written, once
    <Fact>
    Public Sub PushTerminal_QueuesSendAllUsersOnce()
        Dim T As ZTerm = Row("PUSH://REG1")
        OpenMain(T)
        Drive(Sub() Main.ReinviareAnagraficaCompletaToolStripMenuItem.PerformClick())
        Main.GetTermLVI(Terms.Devices.Single).Selected = True ' the list was reloaded
        Drive(Sub() Main.ReinviareAnagraficaCompletaToolStripMenuItem.PerformClick())
        Assert.Equal("SendAllUsers", CStr(DM.ExecuteScalar("SELECT PushCommands FROM Devices")))
        Assert.Equal("PUSH://REG1", CStr(DM.ExecuteScalar("SELECT URI FROM Devices")))
        Assert.False(Terms.Devices.Single.Connected)
        Assert.Equal("", Errors())
    End Sub

    ' Installation ID: a free terminal is claimed, the same PC matches, another PC's terminal is refused without UI, the check can be off
    <Fact>
    Public Sub InstallationID_Rules()
        Stand("127.0.1.13")
        Dim Check As Func(Of Boolean) = Function()
                                            DB.LoadTerms() ' a new object: nothing cached
                                            Dim T As ZTerm = Terms.Devices.Single
                                            Assert.Equal(ConnectResult.OK, T.Connect(0))
                                            Try
                                                Return Functions.CheckInstallationID(T)
                                            Finally
                                                T.Disconnect()
                                            End Try
                                        End Function
        Row("UDP://127.0.1.13")
        Assert.True(Check())
        Dim Mine As String = Probe("127.0.1.13", "C_InstallationID")
        Assert.NotEqual("", Mine)
        Assert.True(Check())
        Assert.Equal(Mine, Probe("127.0.1.13", "C_InstallationID"))

        Dim Other As ZTerm = ZTermFactory.Create("UDP://127.0.1.13")
        Other.Connect(0)
        Other.CustomValue("InstallationID") = "OTHER-PC"
        Other.Disconnect()
        Assert.False(Check())
        Drive(Sub() Functions.ScaricoTimbrature(False, True, TriState.False, "test"))
        Assert.Equal(0L, CLng(DM.ExecuteScalar("SELECT COUNT(*) FROM Timbs")))

        MainModule.Config.CheckAndSetInstallationID = False
        Assert.True(Check())
        Drive(Sub() Functions.ScaricoTimbrature(False, True, TriState.False, "test"))
        Assert.Equal(4L, CLng(DM.ExecuteScalar("SELECT COUNT(*) FROM Timbs")))
        Assert.Equal("OTHER-PC", Probe("127.0.1.13", "C_InstallationID"))
    End Sub

End Class
