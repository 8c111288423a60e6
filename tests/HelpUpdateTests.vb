Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.ServiceModel.Configuration
Imports Xunit
Imports ZENMEFEN.ChangeLog
Imports ZENMEFEN.PELLERIACom
Imports ZENMEFEN.PELLERIACom.My.Resources
Imports ZENMEFEN.WinForms.ChangeLog
Imports ZENMEFEN.WinForms.Dialogs

''' <summary>The SOAP stand-in (stubs/SoapStandIn) on a free loopback port, with the program's own client endpoints pointed at it</summary>
Public Class SoapStandIn
    Implements IDisposable

    Public ReadOnly Url As String
    Public ReadOnly Log As New Concurrent.ConcurrentQueue(Of String)
    Private ReadOnly Proc As Process
    Private ReadOnly Live As ClientSection

    ''' <param name="Updates">Text of its updates data file (Nothing = the shipped updates.txt)</param>
    Public Sub New(Optional ByVal Updates As String = Nothing)
        Dim L As New Sockets.TcpListener(IPAddress.Loopback, 0)
        L.Start()
        Dim Port As Integer = CType(L.LocalEndpoint, IPEndPoint).Port
        L.Stop()
        Url = "http://127.0.0.1:" & Port & "/"
        Dim Dir As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "SoapStandIn", "bin", "Debug", "net48"))
        Dim Args As String = String.Format("""{0}"" {1}", Path.Combine(Dir, "SoapStandIn.exe"), Port)
        If Updates IsNot Nothing Then
            Dim F As String = Path.Combine(TestEnv.NewFolder(), "updates.txt")
            File.WriteAllText(F, Updates)
            Args &= " -u """ & F & """"
        End If
        ' The program's own client endpoints (PELLERIACom.exe.config) on the stand-in's port, into this test domain's
        ' configuration as loaded (Mono reads the file once and has no RefreshSection)
        Dim Program As Configuration = ConfigurationManager.OpenMappedExeConfiguration(New ExeConfigurationFileMap With {
            .ExeConfigFilename = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PELLERIACom.exe.config")}, ConfigurationUserLevel.None)
        Live = CType(ConfigurationManager.GetSection("system.serviceModel/client"), ClientSection)
        Live.Endpoints.Clear()
        For Each E As ChannelEndpointElement In ServiceModelSectionGroup.GetSectionGroup(Program).Client.Endpoints
            Assert.Equal("127.0.0.1", E.Address.Host)
            Live.Endpoints.Add(New ChannelEndpointElement With {.Address = New UriBuilder(E.Address) With {.Port = Port}.Uri, .Contract = E.Contract, .Name = E.Name, .Binding = E.Binding})
        Next
        Dim Ready As New Threading.ManualResetEventSlim
        Proc = New Process With {.StartInfo = New ProcessStartInfo("mono", Args) With {.UseShellExecute = False, .RedirectStandardOutput = True}}
        AddHandler Proc.OutputDataReceived, Sub(s, e)
                                                If e.Data Is Nothing Then Return
                                                Log.Enqueue(e.Data)
                                                If e.Data.Contains("listening") Then Ready.Set()
                                            End Sub
        Proc.Start()
        Proc.BeginOutputReadLine()
        If Ready.Wait(30000) Then Return
        Dispose()
        Throw New InvalidOperationException("SOAP stand-in did not start")
    End Sub

    ''' <summary>Ends the stand-in; the program's endpoints stay at its port, where nothing answers then</summary>
    Public Sub [Stop]()
        If Not Proc.HasExited Then Proc.Kill()
        Proc.WaitForExit()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Live.Endpoints.Clear()
        [Stop]()
    End Sub
End Class

Public Class HelpUpdateTests

    ''' <summary>
    ''' Runs Action and pumps messages until Done (60 s at most). Every window the program opens, but the main one,
    ''' goes to Answer until Answer returns True (Answer closes or cancels it).
    ''' </summary>
    Private Shared Sub Pump(ByVal Action As Action, ByVal Done As Func(Of Boolean), ByVal Answer As Func(Of Form, Boolean))
        Dim Handled As New HashSet(Of Form)
        Using T As New Windows.Forms.Timer With {.Interval = 100}
            AddHandler T.Tick, Sub()
                                   For Each F As Form In Application.OpenForms.Cast(Of Form).ToList
                                       If F IsNot MainFrm AndAlso F.Visible AndAlso Not Handled.Contains(F) AndAlso Answer(F) Then Handled.Add(F)
                                   Next
                               End Sub
            T.Start()
            Action()
            Dim Until As Date = Now.AddSeconds(60)
            Do Until Done()
                If Now > Until Then Throw New TimeoutException()
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
        End Using
    End Sub

    ''' <summary>Clicks the cancel button of the download's wait dialog once the download is under way</summary>
    Private Shared Function CancelRunningDownload(ByVal F As Form) As Boolean
        Dim Dlg As WaitDialog = TryCast(F, WaitDialog)
        If Dlg Is Nothing OrElse Not Dlg.Status.StartsWith("Download in corso") Then Return False
        Dlg.Controls.OfType(Of Button).First.PerformClick()
        Return True
    End Function

    ''' <summary>The program's main window without its load (no discovery): the handle the service callbacks marshal to; its
    ''' layout is kept under a test key (the tests have no entry assembly to name it)</summary>
    Private Shared Function NewMainFrm() As MainForm
        MainFrm = New MainForm
        MainFrm.BaseRegKey = "Software\ZENMEFEN.Tests\MainFormInfo"
        Assert.NotEqual(IntPtr.Zero, MainFrm.Handle)
        Return MainFrm
    End Function

    <Fact>
    Public Sub ChangeLog_TheProgramsLogParsesAndTheDialogShowsOnlyWhatCameAfterAVersion()
        Dim Info As ChangeLogInfo = ChangeLogInfo.LoadFromAssembly(GetType(MainForm).Assembly)
        Assert.Contains(Info, Function(I) I.Version.ToString = "0.9.0.0")
        Assert.Equal(ChangeLogItemType.NewFeature, Info.First(Function(I) I.Version.ToString = "1.0.0.0").First.Type)
        Using Dlg As New ChangeLogDialog(Info, New ZENMEFEN.Version("0.9.0.0"), False)
            Dim Text As String = Dlg.Controls.OfType(Of RichTextBox).First.Text
            Assert.Equal("Novità dalla versione 0.9.0.0", Dlg.Text)
            Assert.Contains("Ver. 1.0.0.0", Text)
            Assert.DoesNotContain("0.9.0.0", Text)
        End Using
        Using Dlg As New ChangeLogDialog(Info, Nothing, True)
            Assert.Contains("Ver. 0.9.0.0", Dlg.Controls.OfType(Of RichTextBox).First.Text)
        End Using

        ' The rules of the format: hidden (XXX) entries and lines, typed/untyped lines, comments, continuations
        Dim Log As ChangeLogInfo = ChangeLogInfo.LoadText("CHANGELOG" & vbLf & "1.1.0.0 - 02/03/2025 [Core]" & vbLf & " [BugFix] fixed" & vbLf & "  more" & vbLf &
                                                          " # why" & vbLf & " XXX - internal" & vbLf & "XXX 1.2.0.0 - 03/03/2025" & vbLf & " - hidden")
        Dim First As ChangeLogItem = Log.Min
        Assert.Equal(New Date(2025, 3, 2), First.Date)
        Assert.Equal("Core", First.ModuleName)
        Assert.Equal("fixed" & vbCrLf & "more", First(0).Text)
        Assert.Equal("why", First(0).Comment)
        Assert.Equal({1, 1}, {First.VisibleLines, First.InvisibleLines})
        Assert.Equal(1, Log.FilterByVisible.Count)
        Assert.Throws(Of FormatException)(Function() ChangeLogInfo.LoadText("CHANGELOG" & vbLf & "1.0.0.0 - 01/01/2025" & vbLf & vbLf & "1.1.0.0 - 02/01/2025"))
    End Sub

    <Fact>
    Public Sub Help_AboutBoxShowsVersionAndCompany_CommandLineHelpNamesTheProgram()
        TestEnv.StartProgram()
        Using Box As New AboutBox
            Box.SetContents(False)
            Assert.Equal(String.Format(Lang.VerFormat, GetType(MainForm).Assembly.GetName.Version), Box.VersionLabel.Text)
            Assert.Equal(Custom.CompanyName, Box.CompanyNameLinkLabel.Text)
        End Using
        Using Dlg As New ArgumentsDialog
            Dlg.Show()
            Assert.Contains(Custom.SoftwareName, Dlg.RichTextBox.Text)
            Assert.Contains("/AUTO", Dlg.RichTextBox.Text)
        End Using
    End Sub

    <Fact>
    Public Sub UpdateCheck_ANewerVersionIgnoredAtStartIsStillOfferedFromTheMenu_AcceptedItDownloadsFromTheStandIn()
        TestEnv.StartProgram()
        Dim Offered As New List(Of String)
        Dim Choice As DialogResult
        Dim Answer = Function(F As Form) As Boolean
                         If TypeOf F Is UpdatesAvailableDialog Then
                             Offered.Add(CType(F, UpdatesAvailableDialog).ChangelogRichTextBox.Text)
                             F.DialogResult = Choice
                             Return True
                         End If
                         Return CancelRunningDownload(F)
                     End Function
        Using Soap As New SoapStandIn(), Frm As MainForm = NewMainFrm()
            Dim Done = Function() Frm.ControllaAggiornamentiToolStripMenuItem.Enabled
            Try
                Choice = DialogResult.Ignore
                Pump(AddressOf Frm.OnAfterLoad, Done, Answer)
                Assert.Single(Offered)
                Assert.Contains("Versione 1.1.0.0", Offered(0))
                Assert.Contains("Corretta la data dei cartellini di fine mese", Offered(0))
                Assert.Equal("1.1.0.0", MainModule.Config.IgnoreUpdateVersion)
                Pump(AddressOf Frm.OnAfterLoad, Done, Answer)
                Assert.Single(Offered)

                Choice = DialogResult.OK
                Pump(AddressOf Frm.ControllaAggiornamentiToolStripMenuItem.PerformClick, Done, Answer)
                Assert.Equal(2, Offered.Count)
                Assert.Contains("GET /download/PELLERIA-COMUpdate.exe", Soap.Log)
            Finally
                MainFrm = Nothing
                File.Delete(Path.Combine(Path.GetTempPath, Custom.SoftwareName & "Update.exe"))
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub UpdateCheck_NothingNewerForThisProgramSaysItIsUpToDate()
        TestEnv.StartProgram()
        Dim Captions As New List(Of String)
        Using Soap As New SoapStandIn("PELLERIA-COM|1.0.0.0|2025-06-01|Prima versione|" & vbLf & "ALTRO|9.0.0.0|2025-06-01|Altro programma|"), Frm As MainForm = NewMainFrm()
            Try
                Pump(AddressOf Frm.ControllaAggiornamentiToolStripMenuItem.PerformClick, Function() Frm.ControllaAggiornamentiToolStripMenuItem.Enabled,
                     Function(F As Form) As Boolean
                         Captions.Add(F.Text)
                         F.DialogResult = DialogResult.OK
                         Return True
                     End Function)
                Assert.Equal({Custom.SoftwareName & " è già aggiornato"}, Captions)
                Assert.Contains("CheckUpdates PELLERIA-COM 1.0.0.0: 0 newer", Soap.Log)
            Finally
                MainFrm = Nothing
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub UpdateCheck_ForcedAtStartWithNothingNewerSaysItIsUpToDate_AnUnreachableServerLeavesTheMenuUsable()
        TestEnv.StartProgram(Args:={"/FORCEUPDATE"})
        Dim Captions As New List(Of String)
        Dim Answer = Function(F As Form) As Boolean
                         Captions.Add(F.Text)
                         F.DialogResult = DialogResult.OK
                         Return True
                     End Function
        Using Frm As MainForm = NewMainFrm()
            Try
                Using Soap As New SoapStandIn("PELLERIA-COM|1.0.0.0|2025-06-01|Prima versione|")
                    Pump(AddressOf Frm.OnAfterLoad, Function() Frm.ControllaAggiornamentiToolStripMenuItem.Enabled, Answer)
                End Using
                Assert.Equal({Custom.SoftwareName & " è già aggiornato"}, Captions)
                Using Soap As New SoapStandIn()
                    Soap.Stop() ' nothing answers at its port
                    Pump(AddressOf Frm.ControllaAggiornamentiToolStripMenuItem.PerformClick, Function() Frm.ControllaAggiornamentiToolStripMenuItem.Enabled, Answer)
                End Using
                Assert.Equal(2, Captions.Count) ' the error, then the menu item usable again
            Finally
                MainFrm = Nothing
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub DeviceInfo_APenDriveFilesUnknownSerialNumberIsLookedUpAtTheStandIn()
        TestEnv.StartProgram()
        Using Soap As New SoapStandIn()
            Dim Term As ZENMEFEN.ZLib.ZTerm = Terms.DownloadTermBySerialNumber("ZREMOTE0001", True)
            Assert.Equal("PW140", Term.Info.Model)
            Assert.Equal("001761000009", Term.Info.MACAddress.ToString)
            Assert.Same(Term, Terms.Devices.GetBySerialNumber("ZREMOTE0001"))
            Assert.Equal(1L, CLng(DM.ExecuteScalar("SELECT COUNT(*) FROM Devices WHERE SerialNumber = 'ZREMOTE0001' AND Platform = 'ZMM220_TFT'")))
            Assert.Null(Terms.DownloadTermBySerialNumber("ZUNKNOWN", True))
        End Using
    End Sub

    <Fact>
    Public Sub Assist_RefusedWhenDisabledOrWithAWrongCode_TheDownloadBehindTheCheckComesFromTheStandIn()
        TestEnv.StartProgram()
        Using Soap As New SoapStandIn(), Frm As MainForm = NewMainFrm()
            Try
                Custom.EnableAssist = False
                Assert.Throws(Of ArgumentException)(Function() Assist.Run())

                Custom.EnableAssist = True
                Custom.AssistURL = Soap.Url & "download/assist.exe"
                Dim Seen As New List(Of String)
                Dim Result As Boolean = True
                ' The code is five digits: a word is wrong whatever the day's code is
                Pump(Sub() Result = Assist.Run(), Function() True,
                     Function(F As Form) As Boolean
                         Dim Box As TextBox = F.Controls.OfType(Of TextBox).FirstOrDefault
                         Seen.Add(If(Box Is Nothing, "", "input: ") & F.Text)
                         If Box Is Nothing Then
                             F.DialogResult = DialogResult.OK
                         Else
                             Box.Text = "wrong"
                             F.AcceptButton.PerformClick()
                         End If
                         Return True
                     End Function)
                Assert.False(Result)
                Assert.Equal({Lang.RemoteAssistanceRequest_Title, "input: " & Lang.RemoteAssistanceCodeRequest_Title, Lang.RemoteAssistanceCodeRequest_Title}, Seen)
                Assert.False(Directory.Exists(Path.Combine(DataPath, "Assist")))
                Assert.DoesNotContain(Soap.Log, Function(L) L.StartsWith("GET"))

                ' Behind the check (reached here without it): the assist tool's download, cancelled while it runs
                Dim AssistModule As Type = GetType(MainForm).Assembly.GetType("ZENMEFEN.PELLERIACom.Assist")
                Dim Target As String = Path.Combine(Directory.CreateDirectory(Path.Combine(DataPath, "Assist")).FullName, "assist.exe")
                AssistModule.GetField("AssistFilename", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, Target)
                Pump(Sub() AssistModule.GetMethod("StartDownload", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, Nothing),
                     Function() True, AddressOf CancelRunningDownload)
                Assert.Contains("GET /download/assist.exe", Soap.Log)
                Assert.True(New FileInfo(Target).Length > 0)
            Finally
                MainFrm = Nothing
            End Try
        End Using
    End Sub

End Class
