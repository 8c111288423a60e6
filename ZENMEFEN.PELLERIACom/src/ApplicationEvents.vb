Imports Microsoft.VisualBasic.ApplicationServices
Imports ZENMEFEN.Log

Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(sender As Object, e As StartupEventArgs) Handles Me.Startup
            e.Cancel = Not ProgramStart.Run(e.CommandLine)
            If e.Cancel AndAlso Me.SplashScreen IsNot Nothing Then Me.SplashScreen.Close()
            If e.Cancel Then ProgramStart.Close() ' a cancelled Startup raises no Shutdown
        End Sub

        ''' <summary>
        ''' Closes the splash after MainForm_Load, so that AboutBox_FormClosed hands the loading state to the main form
        ''' (the framework only disposes the splash, which raises no FormClosed).
        ''' </summary>
        Private Sub MainForm_Loaded(sender As Object, e As EventArgs)
            If Me.SplashScreen IsNot Nothing AndAlso Not Me.SplashScreen.IsDisposed Then
                Me.SplashScreen.Close()
            ElseIf MainFrm IsNot Nothing Then
                MainFrm.LoadingState = Global.ZENMEFEN.PELLERIACom.MainForm.LoadingStateEnum.WaitingTimerLoad
            End If
        End Sub

        ''' <summary>A second start hands its command line to the running instance, which runs its jobs</summary>
        Private Sub MyApplication_StartupNextInstance(sender As Object, e As StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            Try
                StartParams = New StartParamsInfo(e.CommandLine.ToArray)
                ProgramStart.RunJobs()
            Catch ex As Exception
                ElabEx(ex)
            Finally
                StartParams.Reset()
            End Try
        End Sub

        Private Sub MyApplication_Shutdown(sender As Object, e As EventArgs) Handles Me.Shutdown
            ProgramStart.Close()
        End Sub

    End Class

End Namespace

''' <summary>
''' The start of the program, in the order its globals need.
''' </summary>
Friend Module ProgramStart

    ''' <summary>Environment variable that points the data folder elsewhere than the per-user one</summary>
    Public Const DataPathVariable As String = "PELLERIACOM_DATA"

    ''' <summary>Runs the start and the unattended jobs; False when the program ends without the main window</summary>
    Public Function Run(ByVal CommandLine As IList(Of String)) As Boolean
        Dim Language As String = CStr(MyRegKey.GetValue("Language", "auto"))
        If Language <> "auto" Then Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(Language)
        Custom = CustomInfo.LoadFromRegistry()

        DataPath = If(Environment.GetEnvironmentVariable(DataPathVariable), IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), Custom.SoftwareName))
        IO.Directory.CreateDirectory(DataPath)
        DBUpgradePath = IO.Path.Combine(SHA.AppPath, "DBUpgrade")
        OpLog = New RotatingLogFile(IO.Path.Combine(DataPath, "Log", "OpLog.txt"), RotatingLogFile.WriteModeEnum.Performance)

        Try
            StartParams = New StartParamsInfo(CommandLine.ToArray)
        Catch ex As Exception When TypeOf ex Is StartParamsException OrElse TypeOf ex Is ArgumentException
            AddLog(EventType.Error, ex.Message)
            MessageBox.Show(ex.Message, Custom.SoftwareName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
        If StartParams.Help Then
            Using Dlg As New ArgumentsDialog
                Dlg.ShowDialog()
            End Using
            Return False
        End If

        Try
            If AboutBox IsNot Nothing AndAlso StartParams.ShowUI Then
                AboutBox.SetContents(True)
                AboutBox.SetVisible(True)
            End If
            Dim DBFilename As String = ConfiguredDBFilename
            If Not UpgradeDB() Then Return False
            Config = New ConfigInfo
            DB.LoadTerms()
            Backup.DoBackup(True)
            Archive.AutoArchive(True)
            RunJobs()
        Catch ex As Exception
            ElabEx(ex)
            Return False
        End Try
        Return StartParams.ShowUI AndAlso Not StartParams.AutoClose
    End Function

    ''' <summary>The jobs asked by the command line switches</summary>
    Public Sub RunJobs()
        If StartParams.Download Then
            Functions.ScaricoTimbrature(StartParams.ShowUI, True, StartParams.Export, "Scarico automatico")
        ElseIf StartParams.Export = TriState.True Then
            Functions.WriteExportFiles()
        End If
        If StartParams.SynchronizeAll Then Functions.SynchronizeAll(True)
        If StartParams.UsersUpdateAll Then Functions.InviaUtenti(True, False)
        If StartParams.TimeCardGenerate Then
            Functions.TimeCardGenerate(StartParams.TimeCardPath, StartParams.TimeCardMonth.Year, CByte(StartParams.TimeCardMonth.Month), StartParams.TimeCardFormat,
                                       StartParams.TimeCardFileOption, StartParams.TimeCardGroupCode, StartParams.ShowUI, MainFrm)
        End If
    End Sub

    ''' <summary>Closes the log and the database at the end of the program</summary>
    Public Sub Close()
        If OpLog IsNot Nothing Then OpLog.Close()
        If DM IsNot Nothing Then DM.CloseAndDispose()
    End Sub

End Module
