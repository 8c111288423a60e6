Imports System.IO
Imports System.Windows.Forms
Imports OfficeOpenXml
Imports Xunit
Imports ZENMEFEN.Data

''' <summary>003: DataMaster on SQLite, DBUpgrade, Export and Import</summary>
Public Class DataLibraryTests

    Private Shared Function NewDM(ByVal Folder As String) As DataMaster
        Return New DataMaster("Data Source=" & Path.Combine(Folder, "test.s3db"), DataMaster.DataProviderEnum.SQLite)
    End Function

    <Fact>
    Public Sub DataMaster_ParametersScalarTableAndTransactions()
        Dim Folder As String = TestEnv.NewFolder()
        Dim DM As DataMaster = NewDM(Folder)
        DM.Execute("CREATE TABLE People (Id integer PRIMARY KEY, Name text, Born datetime, Active bit)")
        Const Insert As String = "INSERT INTO People (Id, Name, Born, Active) VALUES (@Id, @Name, @Born, @Active)"
        Assert.Equal(1, DM.Execute(Insert, DM.CreateParameter("@Id", DbType.Int32, 1), DM.CreateParameter("@Name", DbType.String, "D'Angelo"),
                                   DM.CreateParameter("@Born", DbType.DateTime, New Date(1990, 5, 4, 8, 30, 0)), DM.CreateParameter("@Active", DbType.Boolean, True)))
        DM.Execute(Insert, DM.CreateParameter("@Id", DbType.Int32, 2), DM.CreateParameter("@Name", DbType.String, Nothing),
                   DM.CreateParameter("@Born", DbType.DateTime, Nothing), DM.CreateParameter("@Active", DbType.Boolean, False))

        Assert.Equal("D'Angelo", DM.ExecuteScalar("SELECT Name FROM People WHERE Id = @Id", DM.CreateParameter("@Id", DbType.Int32, 1)))
        Assert.Equal(2L, CLng(DM.ExecuteScalar("SELECT Id FROM People WHERE Name IS NULL")))
        Assert.Equal("none", DM.ExecuteScalar("SELECT Name FROM People WHERE Id = 99", "none"))
        Dim DT As DataTable = DM.GetDataTable("SELECT * FROM People ORDER BY Id")
        Assert.Equal(2, DT.Rows.Count)
        Assert.Equal(New Date(1990, 5, 4, 8, 30, 0), CDate(DT.Rows(0)("Born")))
        Assert.True(CBool(DT.Rows(0)("Active")))
        Assert.True(DT.Rows(1).IsNull("Born"))

        DM.CreateTransaction()
        DM.Execute("DELETE FROM People")
        Assert.True(DM.RollBackTransaction())
        DM.CreateTransaction()
        DM.Execute("INSERT INTO People (Id, Name) VALUES (3, 'Terzo')")
        Assert.True(DM.CommitTransaction())
        Assert.False(DM.CommitTransaction())
        DM.CloseAndDispose()
        Assert.Equal(3L, CLng(NewDM(Folder).ExecuteScalar("SELECT COUNT(*) FROM People")))
    End Sub

    Private Class Person
        Inherits DataClass
        Public Name As String
        Public Hours As Integer = 8
        Private Note As String = "kept"
        Public ReadOnly Property NoteValue As String
            Get
                Return Note
            End Get
        End Property
    End Class

    <Fact>
    Public Sub DataClass_MembersWhoseColumnTheRowLacksKeepTheirValue()
        Dim DT As New DataTable
        DT.Columns.Add("Name", GetType(String))
        Dim P As New Person
        P.LoadFromDataRow(DT.Rows.Add("Mario Rossi"))
        Assert.Equal("Mario Rossi", P.Name)
        Assert.Equal(8, P.Hours)
        Assert.Equal("kept", P.NoteValue)
    End Sub

    <Fact>
    Public Sub Connectors_GiveTheODBCControlAsTheyReportIt()
        Assert.True(ZENMEFEN.Data.WinForms.Connectors.IsConnectorImplemented(DataMaster.DataProviderEnum.ODBC))
        Using C As ZENMEFEN.Data.WinForms.ConnectorControlBase = ZENMEFEN.Data.WinForms.Connectors.GetConnectorControl(DataMaster.DataProviderEnum.ODBC)
            Assert.IsType(Of ZENMEFEN.Data.WinForms.ODBCConnector)(C)
        End Using
    End Sub

    Private Shared ReadOnly DataDir As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "data"))

    ''' <summary>Runs the upgrade (its dialogs confirmed) of the folder's scripts on the folder's test.s3db</summary>
    ''' <param name="Log">Text of the log file the upgrade wrote (then deleted)</param>
    Private Shared Function RunUpgrade(ByVal Folder As String, ByVal Level As DBUpgrade.TransactionsLevelEnum, ByRef Up As DBUpgrade, Optional ByRef Log As String = Nothing) As Boolean
        Dim Result As Boolean, U As New DBUpgrade("Data Source=" & Path.Combine(Folder, "test.s3db"), DataMaster.DataProviderEnum.SQLite, Folder)
        Dim Title As String = "zmtests-" & Guid.NewGuid.ToString("N")
        Dim LogFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), Title & ".log")
        TestEnv.ConfirmDialogs(Sub() Result = U.Start(Title, Level))
        If File.Exists(LogFile) Then Log = File.ReadAllText(LogFile) : File.Delete(LogFile)
        Up = U
        Return Result
    End Function

    <Fact>
    Public Sub DBUpgrade_RunsScriptsFromAFolderOrA7zUpToTheLatestVersion()
        Dim Loose As String = TestEnv.NewFolder()
        File.WriteAllText(Path.Combine(Loose, "1.1.Schema.sql"), "CREATE TABLE DBUpgrades (VersioneDB int);" & vbCrLf & "CREATE TABLE Users (Code text, Name text);" & vbCrLf & "INSERT INTO DBUpgrades VALUES (1);")
        File.WriteAllText(Path.Combine(Loose, "2.1.Users.sql"), "INSERT INTO Users VALUES ('1001', 'Mario Rossi')" & vbCrLf & "GO" & vbCrLf & "UPDATE Users SET Name = Name || ' 2.1'")
        File.WriteAllText(Path.Combine(Loose, "2.2.sql"), "UPDATE Users SET Name = Name || ' 2.2'; INSERT INTO DBUpgrades VALUES (2);")
        ' tests/data/upgrade.7z: 1.1.Schema.sql as above; 2.1.Users.sql inserts Mario Rossi and version 2
        Dim Packed As String = TestEnv.NewFolder()
        File.Copy(Path.Combine(DataDir, "upgrade.7z"), Path.Combine(Packed, "upgrade.7z"))

        For Each Folder As String In {Loose, Packed}
            Assert.Equal(2, DBUpgrade.GetLatestUpgradeVer(Folder))
            Dim Up As DBUpgrade = Nothing
            Assert.True(RunUpgrade(Folder, DBUpgrade.TransactionsLevelEnum.tl_GlobalAndGroup, Up))
            Assert.Equal(2, Up.CurrentVersion)
            Assert.Equal(2, Up.GetStandardDBVersion())
            Assert.False(RunUpgrade(Folder, DBUpgrade.TransactionsLevelEnum.tl_GlobalAndGroup, Up)) ' already up to date
        Next
        Assert.Equal("Mario Rossi 2.1 2.2", NewDM(Loose).ExecuteScalar("SELECT Name FROM Users"))
        Assert.Equal("Mario Rossi", NewDM(Packed).ExecuteScalar("SELECT Name FROM Users"))
    End Sub

    <Fact>
    Public Sub DBUpgrade_StopsAtAFailingScriptKeepsTheCommittedVersionAndLogsIt()
        Dim Folder As String = TestEnv.NewFolder()
        File.WriteAllText(Path.Combine(Folder, "1.1.Schema.sql"), "CREATE TABLE DBUpgrades (VersioneDB int); INSERT INTO DBUpgrades VALUES (1);")
        File.WriteAllText(Path.Combine(Folder, "2.1.Bad.sql"), "CREATE TABLE Extra (X int); INSERT INTO Missing VALUES (1);")
        Dim Up As DBUpgrade = Nothing, Log As String = Nothing
        Assert.False(RunUpgrade(Folder, DBUpgrade.TransactionsLevelEnum.SingleVersions, Up, Log))
        Assert.Equal(Path.Combine(Folder, "2.1.Bad.sql"), Up.UpdateErr_ScriptFilename)
        Assert.Contains("Missing", Up.UpdateErr_Exception.Message)
        Assert.Equal(1, Up.CurrentVersion)
        Assert.Equal(1, Up.GetStandardDBVersion())
        Assert.False(NewDM(Folder).TableExists("Extra"))
        Assert.Contains("INTERROTTO UPGRADE", Log)

        File.WriteAllText(Path.Combine(Folder, "3.sql"), "")
        Assert.Throws(Of DBUpgrade.DBUpgradeException)(Function() DBUpgrade.GetLatestUpgradeVer(Folder))
    End Sub

    <Fact>
    Public Sub DBUpgrade_StartsAgainOnTheSameInstanceAfterAFailedScriptIsFixed()
        Dim Folder As String = TestEnv.NewFolder()
        File.WriteAllText(Path.Combine(Folder, "1.1.Schema.sql"), "CREATE TABLE DBUpgrades (VersioneDB int); INSERT INTO DBUpgrades VALUES (1);")
        File.WriteAllText(Path.Combine(Folder, "2.1.Extra.sql"), "INSERT INTO Missing VALUES (1);")
        Dim Up As DBUpgrade = Nothing, Result As Boolean
        Assert.False(RunUpgrade(Folder, DBUpgrade.TransactionsLevelEnum.SingleVersions, Up))
        File.WriteAllText(Path.Combine(Folder, "2.1.Extra.sql"), "CREATE TABLE Extra (X int); INSERT INTO DBUpgrades VALUES (2);")
        Dim Title As String = "zmtests-" & Guid.NewGuid.ToString("N")
        TestEnv.ConfirmDialogs(Sub() Result = Up.Start(Title, DBUpgrade.TransactionsLevelEnum.SingleVersions))
        File.Delete(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), Title & ".log"))
        Assert.True(Result)
        Assert.Equal(2, Up.GetStandardDBVersion())
    End Sub

    Private Shared Function SampleTable() As DataTable
        Dim DT As New DataTable("Persone")
        DT.Columns.Add("Code", GetType(String))
        DT.Columns.Add("Name", GetType(String))
        DT.Columns.Add("Born", GetType(Date))
        DT.Columns.Add("Hours", GetType(Decimal))
        DT.Rows.Add("1001", "Rossi ""Mario""", New Date(1990, 5, 4, 8, 30, 0), 7.5D)
        DT.Rows.Add("1002", "A & B", DBNull.Value, 8D)
        Return DT
    End Function

    <Fact>
    Public Sub Export_DataTableAndListViewToCsvXmlAndXlsx()
        Dim Folder As String = TestEnv.NewFolder()
        Dim DT As DataTable = SampleTable()

        Export.ToFile(DT, Path.Combine(Folder, "t.csv"))
        Dim Lines As String() = File.ReadAllLines(Path.Combine(Folder, "t.csv"))
        Assert.Equal(3, Lines.Length)
        Assert.Equal("""Code"";""Name"";""Born"";""Hours""", Lines(0))
        Assert.StartsWith("""1001"";""Rossi """"Mario"""""";", Lines(1))
        Assert.StartsWith("""1002"";""A & B"";;8", Lines(2))

        Export.ToFile(DT, Path.Combine(Folder, "t.xml"), "Foglio ""1""")
        Dim Xml As New System.Xml.XmlDocument
        Xml.Load(Path.Combine(Folder, "t.xml"))
        Dim NS As New System.Xml.XmlNamespaceManager(Xml.NameTable)
        NS.AddNamespace("ss", "urn:schemas-microsoft-com:office:spreadsheet")
        Assert.Equal("Foglio '1'", Xml.SelectSingleNode("//ss:Worksheet/@ss:Name", NS).Value)
        Dim Cells = Xml.SelectNodes("//ss:Row[2]/ss:Cell/ss:Data", NS).Cast(Of System.Xml.XmlNode).Select(Function(N) N.InnerText)
        Assert.Equal({"1001", "Rossi ""Mario""", "1990-05-04T08:30:00.000", "7.5"}, Cells)
        Assert.Equal("A & B", Xml.SelectSingleNode("//ss:Row[3]/ss:Cell[2]/ss:Data", NS).InnerText)

        Export.ToFile(DT, Path.Combine(Folder, "t.xlsx"), "Ore: gennaio/febbraio 2024 e marzo")
        Using X As New ExcelPackage(New FileInfo(Path.Combine(Folder, "t.xlsx")))
            Dim Sheet As ExcelWorksheet = X.Workbook.Worksheets(1)
            Assert.Equal("Ore_ gennaio_febbraio 2024 e ma", Sheet.Name)
            Assert.Equal({"Code", "Name", "Born", "Hours"}, Enumerable.Range(1, 4).Select(Function(C) CStr(Sheet.Cells(1, C).Value)))
            Assert.True(Sheet.Cells(1, 1).Style.Font.Bold)
            Assert.Equal(New Date(1990, 5, 4, 8, 30, 0), Sheet.GetValue(Of Date)(2, 3))
            Assert.Equal(7.5D, Sheet.GetValue(Of Decimal)(2, 4))
            Assert.Null(Sheet.Cells(3, 3).Value)
            Assert.Equal(3, Sheet.Dimension.Rows)
        End Using

        Using LV As New ListView With {.View = View.Details}
            LV.Columns.Add("Codice")
            LV.Columns.Add("Nome")
            LV.Items.Add(New ListViewItem({"1001", "Mario Rossi"}))
            LV.Items.Add(New ListViewItem({"1002", "Anna Bianchi"}))
            Export.ToFile(LV, Path.Combine(Folder, "lv.csv"))
            Export.ToFile(LV, Path.Combine(Folder, "lv.xlsx"))
        End Using
        Assert.Equal({"""Codice"";""Nome""", """1001"";""Mario Rossi""", """1002"";""Anna Bianchi"""}, File.ReadAllLines(Path.Combine(Folder, "lv.csv")))
        Using X As New ExcelPackage(New FileInfo(Path.Combine(Folder, "lv.xlsx")))
            Assert.Equal("Anna Bianchi", X.Workbook.Worksheets(1).Cells(3, 2).Value)
        End Using
        Assert.Throws(Of ApplicationException)(Sub() Export.ToFile(DT, Path.Combine(Folder, "t.txt")))
    End Sub

    <Fact>
    Public Sub Export_DataTableHoldingADeletedRowNotYetAccepted()
        Dim Folder As String = TestEnv.NewFolder()
        Dim DT As DataTable = SampleTable()
        DT.AcceptChanges()
        DT.Rows(0).Delete()
        Export.ToFile(DT, Path.Combine(Folder, "d.csv"))
        Assert.Equal(3, File.ReadAllLines(Path.Combine(Folder, "d.csv")).Length)
    End Sub

    <Fact>
    Public Sub Import_CsvAndXlsxPreviewAndDefinition()
        Dim Folder As String = TestEnv.NewFolder()
        Dim Csv As String = Path.Combine(Folder, "in.csv")
        File.WriteAllLines(Csv, {"""Codice"";""Nome"";""Ore""", "1001;""Rossi; Mario"";7.5", "1002; ""Bianchi"" ;8"})
        Using F As Import.SpreadsheetFileBase = Import.GetSpreadsheetFile(Csv)
            Dim Preview As DataTable = F.GetPreviewDataTable(0, 100)
            Assert.Equal({"A", "B", "C"}, Preview.Columns.Cast(Of DataColumn).Select(Function(C) C.ColumnName))
            Assert.Equal({"1001", "Rossi; Mario", "7.5"}, Preview.Rows(1).ItemArray.Select(Function(V) CStr(V)))
            Assert.Equal("Bianchi", Preview.Rows(2)("B"))

            Dim Def As New Import.ImportDefinition
            Def.Fields.Add(New Import.FieldDefinition("Code|System.String|Codice|0|NULL|1|1"))
            Def.Fields.Add(New Import.FieldDefinition("Hours|System.Decimal|Ore|0|NULL|1|0"))
            Def.Fields.Add(New Import.FieldDefinition("Source|System.String||1|""csv""|0|0"))
            Dim Typed As DataTable = F.ExportToDataTable(Def)
            Assert.Equal(2, Typed.Rows.Count)
            Assert.Equal({"1001", "1002"}, Typed.Rows.Cast(Of DataRow).Select(Function(R) CStr(R("Code"))))
            Assert.Equal(8D, Typed.Rows(1)("Hours"))
            Assert.Equal("csv", Typed.Rows(0)("Source"))
        End Using

        Dim Xlsx As String = Path.Combine(Folder, "in.xlsx")
        Using X As New ExcelPackage(New FileInfo(Xlsx))
            X.Workbook.Worksheets.Add("Primo").Cells(1, 1).Value = "ignorato"
            Dim Sheet As ExcelWorksheet = X.Workbook.Worksheets.Add("Secondo")
            Sheet.Cells(1, 1).Value = "Codice" : Sheet.Cells(1, 2).Value = "Ore"
            Sheet.Cells(2, 1).Value = "1001" : Sheet.Cells(2, 2).Value = 7.5
            X.Save()
        End Using
        Using F As Import.SpreadsheetFileBase = Import.GetSpreadsheetFile(Xlsx)
            Assert.Equal({"Primo", "Secondo"}, F.SheetNames)
            Dim Preview As DataTable = F.GetPreviewDataTable(1, 100)
            Assert.Equal(2, Preview.Rows.Count)
            Assert.Equal({"1001", "7.5"}, Preview.Rows(1).ItemArray.Select(Function(V) Convert.ToString(V, Globalization.CultureInfo.InvariantCulture)))
        End Using
        Assert.Throws(Of ApplicationException)(Function() Import.GetSpreadsheetFile(Path.Combine(Folder, "in.xml")))
    End Sub

    <Fact>
    Public Sub Import_ARowWithAValueNotOfTheColumnTypeIsSkippedWhenIgnoringRowsWithErrors()
        Dim Csv As String = Path.Combine(TestEnv.NewFolder(), "in.csv")
        File.WriteAllLines(Csv, {"Codice;Ore", "1001;7", "1002;", "1003;8"})
        Dim Def As New Import.ImportDefinition
        Def.Fields.Add(New Import.FieldDefinition("Code|System.String|Codice|0|NULL|1|1"))
        Def.Fields.Add(New Import.FieldDefinition("Hours|System.Decimal|Ore|0|NULL|1|0"))
        Using F As Import.SpreadsheetFileBase = Import.GetSpreadsheetFile(Csv)
            Assert.Equal({"1001", "1003"}, F.ExportToDataTable(Def).Rows.Cast(Of DataRow).Select(Function(R) CStr(R("Code"))))
            Def.IgnoreRowsWithErrors = False
            Assert.Throws(Of ApplicationException)(Function() F.ExportToDataTable(Def))
        End Using
    End Sub

    <Fact>
    Public Sub Import_DefinitionSavedToAFileLoadsBack()
        Dim Folder As String = TestEnv.NewFolder()
        Dim Def As New Import.ImportDefinition With {.Filename = Path.Combine(Folder, "in.csv")}
        Def.Fields.Add(New Import.FieldDefinition("Hours|System.Decimal|Ore|1|7.5|1|0"))
        Assert.Equal(7.5D, Def.Fields("Hours").FixedValue)
        Def.SaveFile(Path.Combine(Folder, "p.ImportProfile"))
        Dim Loaded As New Import.ImportDefinition(Path.Combine(Folder, "p.ImportProfile"))
        Assert.Equal(Def.Filename, Loaded.Filename)
        Assert.Equal("Ore", Loaded.Fields("Hours").ImportColumnName)
    End Sub

End Class
