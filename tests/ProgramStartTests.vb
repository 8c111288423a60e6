Imports System.IO
Imports Xunit
Imports ZENMEFEN.PELLERIACom

Public Class ProgramStartTests

    <Fact>
    Public Sub Start_BuildsTheDatabaseOnAnEmptyFolderAndLeavesItAloneNextTime()
        Dim Folder As String = TestEnv.NewFolder()
        Assert.True(TestEnv.StartProgram(Folder))
        Assert.Equal(Path.Combine(Folder, "db.s3db"), ConfiguredDBFilename)
        Assert.Equal(1L, CLng(DM.ExecuteScalar("SELECT MAX(VersioneDB) FROM DBUpgrades")))
        Assert.True(File.Exists(Path.Combine(Folder, "db.0")))
        DM.Execute("INSERT INTO Workcodes (Code, Description) VALUES (7, 'kept')")

        Assert.True(TestEnv.StartProgram(Folder))
        Assert.Equal(1L, CLng(DM.ExecuteScalar("SELECT COUNT(*) FROM DBUpgrades")))
        Assert.Equal("kept", CStr(DM.ExecuteScalar("SELECT Description FROM Workcodes WHERE Code = 7")))
    End Sub

    <Fact>
    Public Sub Start_UnattendedOnANewDatabaseStopsWithoutUpgrading()
        Dim Folder As String = TestEnv.NewFolder()
        Assert.False(TestEnv.StartProgram(Folder, Args:={"/AUTO"}))
        Assert.False(File.Exists(Path.Combine(Folder, "db.0")))
    End Sub

    <Fact>
    Public Sub Start_AWrongSwitchIsRefused()
        Assert.False(TestEnv.StartProgram(Args:={"/NOSUCHSWITCH"}))
        Assert.Throws(Of StartParamsException)(Function() New StartParamsInfo({"NOPREFIX"}))
    End Sub

    <Fact>
    Public Sub Start_AutoDownloadsTheStandInsPunchesWithNoWindow()
        Dim Folder As String = TestEnv.NewFolder()
        Assert.True(TestEnv.StartProgram(Folder))
        Using Term As New StandIn("127.0.0.2")
            DM.Execute("INSERT INTO Devices (URI, Name, Code, Active) VALUES ('UDP://127.0.0.2:4370', 'T1', '1', 1)")
            Assert.False(TestEnv.StartProgram(Folder, Args:={"/AUTO"}))
            Assert.Null(MainFrm)
            Assert.True(CLng(DM.ExecuteScalar("SELECT COUNT(*) FROM Timbs")) > 0)
            Assert.Equal(1L, CLng(DM.ExecuteScalar("SELECT COUNT(*) FROM DownloadBatches WHERE IsAuto = 1")))
        End Using
    End Sub

    <Fact>
    Public Sub Start_AutoAsTheProgramKeepsTheDownloadInTheOperationsLog()
        Dim Folder As String = TestEnv.NewFolder()
        Assert.True(TestEnv.StartProgram(Folder))
        DM.Execute("INSERT INTO Devices (URI, Name, Code, Active) VALUES ('UDP://127.0.0.3:4370', 'T1', '1', 1)")
        ProgramStart.Close()
        Using Term As New StandIn("127.0.0.3")
            Dim Info As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PELLERIACom.exe") & """ /AUTO") With {.UseShellExecute = False}
            Info.EnvironmentVariables(ProgramStart.DataPathVariable) = Folder
            Using P As Process = Process.Start(Info)
                Assert.True(P.WaitForExit(120000))
            End Using
        End Using
        Dim OpLog As String = File.ReadAllText(Directory.GetFiles(Path.Combine(Folder, "Log"), "OpLog*").Single)
        Assert.Contains("Avvio download timbrature terminale", OpLog)
        Assert.Contains("Timbrature correttamente ricevute da: T1", OpLog) ' written just before the end
    End Sub

End Class
