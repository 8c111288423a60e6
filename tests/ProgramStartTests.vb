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

End Class
