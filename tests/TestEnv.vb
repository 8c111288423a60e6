Imports System.IO
Imports Microsoft.Win32
Imports Xunit
Imports ZENMEFEN.PELLERIACom

' The program keeps its state in module globals: the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>A terminal stand-in (stubs/ZTermStub) on a loopback address, for the time of a test</summary>
Public Class StandIn
    Implements IDisposable

    Public ReadOnly Address As String
    Private ReadOnly Proc As Process

    ''' <param name="Seed">Text of the seed data file (Nothing = the shipped terminal1.txt)</param>
    Public Sub New(ByVal Address As String, Optional ByVal Seed As String = Nothing, Optional ByVal ExtraArgs As String = "")
        Me.Address = Address
        Dim Dir As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "ZTermStub", "bin", "Debug", "net48"))
        Dim DataFile As String = Path.Combine(Dir, "terminal1.txt")
        If Seed IsNot Nothing Then
            DataFile = Path.Combine(TestEnv.NewFolder(), "terminal.txt")
            File.WriteAllText(DataFile, Seed)
        End If
        Dim Info As New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" -a {2} {3}", Path.Combine(Dir, "ZTermStub.exe"), DataFile, Address, ExtraArgs)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardInput = True}
        Proc = Process.Start(Info)
        Do
            Dim Line As String = Proc.StandardOutput.ReadLine()
            If Line Is Nothing Then Throw New InvalidOperationException("terminal stand-in did not start")
            If Line.Contains("listening") Then Exit Do
        Loop
        Threading.Tasks.Task.Run(Function() Proc.StandardOutput.ReadToEnd()) ' keeps its log from filling the pipe
    End Sub

    ''' <summary>Shipped seed data file of the stand-in</summary>
    Public Shared ReadOnly Property DefaultSeed As String
        Get
            Return File.ReadAllText(Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "ZTermStub", "terminal1.txt")))
        End Get
    End Property

    ''' <summary>A command on the stand-in's console (e.g. "punch 1")</summary>
    Public Sub Command(ByVal Text As String)
        Proc.StandardInput.WriteLine(Text)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Proc.HasExited Then Proc.Kill()
        Proc.WaitForExit()
    End Sub
End Class

''' <summary>The program's environment for a test: its own data folder, installed registry key, discovery on loopback</summary>
Public Module TestEnv

    Public Function NewFolder() As String
        Dim d As String = Path.Combine(Path.GetTempPath, "zmtests-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>The program's main window for a test (the test domain has no entry assembly to name its registry key)</summary>
    Public Function NewMainForm() As MainForm
        Return New MainForm With {.BaseRegKey = "Software\PELLERIACom\MainFormInfo"}
    End Function

    ''' <summary>Closes every modal window the program opens (MessageBox, upgrade dialog...) with OK while Action runs</summary>
    Public Sub ConfirmDialogs(ByVal Action As Action)
        Using T As New Windows.Forms.Timer With {.Interval = 300}
            AddHandler T.Tick, Sub()
                                   For Each F As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList
                                       If F.Modal Then F.DialogResult = Windows.Forms.DialogResult.OK
                                   Next
                               End Sub
            T.Start()
            Action()
        End Using
    End Sub

    ''' <summary>
    ''' The program's start on a new data folder (as installed: the customisation key exists), with the given switches.
    ''' Dialogs are confirmed. Returns what the start returns (True = the main window would follow).
    ''' </summary>
    Public Function StartProgram(Optional ByVal DataFolder As String = Nothing, Optional ByVal FunctionalityLevel As Integer = 0, Optional ByVal Args As String() = Nothing) As Boolean
        ' Mono's file dialog opens in the folder it used last, else on the Desktop; a missing Desktop stops it with a message
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))
        DataPath = If(DataFolder, NewFolder())
        Environment.SetEnvironmentVariable(ProgramStart.DataPathVariable, DataPath)
        Environment.SetEnvironmentVariable("ZTERM_DISCOVERY_ADDRESS", "127.0.0.1")
        Using K As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\PELLERIA-COM")
            K.SetValue("FunctionalityLevel", FunctionalityLevel.ToString)
        End Using
        ProgramStart.Close()
        ConfiguredDBFilename = Nothing ' the default database of the data folder
        Dim Result As Boolean
        ConfirmDialogs(Sub() Result = ProgramStart.Run(If(Args, New String() {})))
        Return Result
    End Function

End Module
