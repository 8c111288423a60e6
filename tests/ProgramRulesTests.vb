Imports Microsoft.Win32
Imports Xunit
Imports ZENMEFEN.PELLERIACom

Public Class ProgramRulesTests

    <Fact>
    Public Sub TimbFile_ReadsATerminalsLine()
        Dim Rec As New TimbFileRecordInfo(" 123456789 " & vbTab & "2009-12-31 23:59:59" & vbTab & " 01" & vbTab & "15" & vbTab & "4" & vbTab & "12")
        Assert.Equal("123456789", Rec.UserCode)
        Assert.Equal(New Date(2009, 12, 31, 23, 59, 59), Rec.DateTime)
        Assert.Equal({"01", "15", "12"}, {Rec.DeviceID, CStr(Rec.Status), CStr(Rec.WorkCode)})
        Assert.Equal(ZENMEFEN.ZLib.AttendanceType.RFID, Rec.AttendanceType)
        ' A numeric media the program doesn't know
        Assert.Equal(ZENMEFEN.ZLib.AttendanceType.Unknown, New TimbFileRecordInfo("1" & vbTab & "2009-12-31 23:59:59" & vbTab & "01" & vbTab & "0" & vbTab & "2" & vbTab & "0").AttendanceType)
    End Sub

    <Fact>
    Public Sub TimbFile_RefusesABadLineWithTheLineInTheError()
        For Each Fields As String() In {
            New String() {"1", "2009-12-31 23:59:59", "01", "0", "1"},
            New String() {" ", "2009-12-31 23:59:59", "01", "0", "1", "0"},
            New String() {"1234567890", "2009-12-31 23:59:59", "01", "0", "1", "0"},
            New String() {"1", "31/12/2009 23:59:59", "01", "0", "1", "0"},
            New String() {"1", "2009-12-31 23:59:59", "01", "256", "1", "0"},
            New String() {"1", "2009-12-31 23:59:59", "01", "0", "dito", "0"},
            New String() {"1", "2009-12-31 23:59:59", "01", "0", "1", "-1"}}
            Dim Line As String = String.Join(vbTab, Fields)
            Dim Ex As TimbFileBadFormatException = Assert.Throws(Of TimbFileBadFormatException)(Function() New TimbFileRecordInfo(Line))
            Assert.Equal(Line, Ex.Record)
            Assert.EndsWith(". Record: " & Line.Replace(vbTab, "#"), Ex.Message)
        Next
    End Sub

    ''' <summary>The program's customisation as installed, at the given level</summary>
    Private Shared Sub SetFunctionalityLevel(ByVal Level As FunctionalityLevelEnum)
        Using K As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\PELLERIA-COM")
            K.SetValue("FunctionalityLevel", CInt(Level).ToString)
        End Using
        TestEnv.ConfirmDialogs(Sub() Custom = CustomInfo.LoadFromRegistry())
        Assert.Equal(Level, Custom.FunctionalityLevel)
    End Sub

    <Fact>
    Public Sub StartParams_ShowUIAndExportFollowTheirOrderRules()
        SetFunctionalityLevel(FunctionalityLevelEnum.PWZCOM)
        Dim P As New StartParamsInfo({"/AUTO"})
        Assert.Equal({True, True, False}, {P.Download, P.AutoClose, P.ShowUI})
        Assert.Equal(TriState.UseDefault, P.Export)
        ' An explicit SHOWUI wins over AUTO whichever comes first
        Assert.True(New StartParamsInfo({"-showui", "/auto"}).ShowUI)
        Assert.True(New StartParamsInfo({"/AUTO", "/SHOWUI"}).ShowUI)
        Assert.False(New StartParamsInfo({"/HIDEUI"}).ShowUI)
        ' The last of EXPORT/NOEXPORT wins
        Assert.Equal(TriState.False, New StartParamsInfo({"/EXPORT", "/NOEXPORT"}).Export)
        Assert.Equal(TriState.True, New StartParamsInfo({"/NOEXPORT", "-export"}).Export)
    End Sub

    <Fact>
    Public Sub StartParams_TimeCardsOnlyAboveTheBaseLevelAndWithValidValues()
        SetFunctionalityLevel(FunctionalityLevelEnum.EASYPRE)
        Dim P As New StartParamsInfo({"/TCGEN:Excel", "-tcgenopt:single", "/TCGENPATH:c:\Cartellini Mese", "/TCGENGROUP:001", "/TCGENMONTH:2022-08"})
        Assert.True(P.TimeCardGenerate)
        Assert.Equal(TimeCardFormatEnum.Excel, P.TimeCardFormat)
        Assert.Equal(TimeCardFileOptionEnum.OneFileOnly, P.TimeCardFileOption)
        Assert.Equal({"c:\Cartellini Mese", "001"}, {P.TimeCardPath, P.TimeCardGroupCode})
        Assert.Equal(New Date(2022, 8, 1), P.TimeCardMonth)
        Assert.Equal(New Date(Now.Year, Now.Month, 1).AddMonths(-3), New StartParamsInfo({"/TCGENMONTH:-3"}).TimeCardMonth)
        Assert.Equal(New Date(Now.Year, Now.Month, 1), New StartParamsInfo({"/TCGENMONTH:Current"}).TimeCardMonth)

        For Each Arg As String In {"/TCGEN", "/TCGEN:Html", "/TCGENPATH:", "/TCGENOPT:both", "/TCGENGROUP", "/TCGENMONTH:2022-13"}
            Dim Ex As StartParamsException = Assert.Throws(Of StartParamsException)(Function() New StartParamsInfo({Arg}))
            Assert.Equal(Arg.Substring(1), Ex.WrongParam)
        Next

        SetFunctionalityLevel(FunctionalityLevelEnum.PWZCOM)
        Assert.Throws(Of ArgumentException)(Function() New StartParamsInfo({"/TCGEN:PDF"}))
    End Sub

End Class
