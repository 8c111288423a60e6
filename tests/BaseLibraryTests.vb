Imports System.IO
Imports Xunit
Imports ZENMEFEN.Log

Public Class BaseLibraryTests

    Private Shared Function TempFile(ByVal Name As String) As String
        Dim d As String = Path.Combine(Path.GetTempPath, "zmtests-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(d)
        Return Path.Combine(d, Name)
    End Function

    <Fact>
    Public Sub RotatingLogFile_WritesToTodaysFileInBothModes()
        Dim Base As String = TempFile("op.log")
        Dim Log As New RotatingLogFile(Base)
        Log.Write("first line")
        Log.WriteMode = RotatingLogFile.WriteModeEnum.Performance
        Log.Write("second line")
        Log.Close()
        Dim Expected As String = Path.Combine(Path.GetDirectoryName(Base), "op " & Now.ToString("yyyy-MM-dd") & ".log")
        Assert.Equal(Expected, Log.Filename)
        Dim Text As String = File.ReadAllText(Expected)
        Assert.Contains("first line", Text)
        Assert.Contains("second line", Text)
    End Sub

    <Fact>
    Public Sub INIFile_SavesAndReadsBackSectionsAndKeys()
        Dim FileName As String = TempFile("def.ini")
        Assert.Throws(Of FileNotFoundException)(Function() New INIFile(FileName, False))
        Dim Ini As New INIFile(FileName, True)
        Ini.SetKey("General", "SkipRows", 3)
        Ini.SetKey("General", "Name", "a=b")
        Ini.Save()
        Ini.RemoveKey("General", "SkipRows")
        Dim Back As New INIFile(FileName)
        Assert.Equal("3", Back("general", "skiprows"))
        Assert.Equal("a=b", Back.GetKey("General", "Name", ""))
        Assert.Equal("0", Back.GetKey("General", "Missing", 0))
        Assert.False(Ini.IsKeyPresent("General", "SkipRows"))
    End Sub

    Private Class TestMemory
        Inherits Config.INIFilePermanentMemory
        Public Sub New(ByVal FileName As String, ByVal Priority As Config.PermanentMemoryPriority)
            MyBase.New(FileName, Priority)
        End Sub
        Protected Overrides Sub OnConfigItemsInit()
        End Sub
        Public Sub Put(ByVal Key As String, ByVal Value As String)
            SetValue(Key, Value)
        End Sub
    End Class

    <Fact>
    Public Sub INIFilePermanentMemory_SecurityPrioritySavesEachChange()
        Dim FileName As String = TempFile("mem.ini")
        Dim Mem As New TestMemory(FileName, Config.PermanentMemoryPriority.Security)
        Mem.Put("Net.Port", "4370")
        Mem.Put("Plain", "x")
        Dim Ini As New INIFile(FileName)
        Assert.Equal("4370", Ini("Net", "Port"))
        Assert.Equal("x", Ini("Generic", "Plain"))
    End Sub

    <Fact>
    Public Sub INIFilePermanentMemory_PerformancePrioritySavesOnDispose()
        Dim FileName As String = TempFile("perf.ini")
        Dim Mem As New TestMemory(FileName, Config.PermanentMemoryPriority.Performance)
        Mem.Put("Net.Port", "4370")
        Assert.True(Mem.Changed)
        Mem.Dispose()
        Dim Ini As New INIFile(FileName)
        Assert.Equal("4370", Ini("Net", "Port"))
    End Sub

    <Fact>
    Public Sub ThreadSafeLogFile_WritesAgainAfterClose()
        Dim FileName As String = TempFile("ts.log")
        Dim Log As New ThreadSafe.ThreadSafeLogFile(FileName)
        Log.Write("first line")
        Log.Close()
        Log.Write("second line")
        Log.Close()
        Dim Text As String = File.ReadAllText(FileName)
        Assert.Contains("first line", Text)
        Assert.Contains("second line", Text)
    End Sub

    <Fact>
    Public Sub HumanSerializer_ColorRoundTripsWithAlpha()
        Dim Col As Color = Color.FromArgb(128, 255, 0, 0)
        Assert.Equal(Col.ToArgb, HumanSerializer.DeserializeColor(HumanSerializer.Serialize(Col)).ToArgb)
    End Sub

    <Fact>
    Public Sub CRC_KnownCheckValues()
        Dim Data As Byte() = Text.Encoding.ASCII.GetBytes("123456789")
        Assert.Equal(&HCBF43926UI, New CRC.CRC32().GetUInteger(Data))
        Assert.Equal(CUShort(&H29B1), New CRC.CRC16CCITT().GetUShort(Data))
    End Sub

    <Fact>
    Public Sub ParamField_FormatsValuesWidthsAndNulls()
        Dim p As New ParamField("{Code,5}|{Name}|{When:yyyyMMdd}|{Missing|NA}")
        p.ParamValues.Add("Code", 42)
        p.ParamValues.Add("Name", "Rossi")
        p.ParamValues.Add("When", New Date(2026, 12, 15))
        p.ParamValues.Add("Missing", DBNull.Value)
        Assert.Equal("   42|Rossi|20261215|NA", p.ToString)
    End Sub

    <Fact>
    Public Sub SHA_Conversions()
        Assert.True(SHA.ConvertToBoolean("si", False))
        Assert.False(SHA.ConvertToBoolean("0", True))
        Assert.True(SHA.ConvertToBoolean("not a boolean", True))
        Assert.Equal("abc", SHA.StringDeApix("'abc'"))
        Assert.Equal("7", SHA.IsNull(DBNull.Value, "7"))
        Assert.Equal("02:05", SHA.TimeSpanFormat(New TimeSpan(2, 5, 0), SHA.TimeSpanSymbols.HH_MM, SHA.TimeSpanPart.Hours, SHA.TimeSpanPart.Minutes))
        Assert.Equal(New String() {"a", "{b;c}", "d"}, SHA.SplitParametricString("a;{b;c};d", ";", "{", "}"))
    End Sub

    <Fact>
    Public Sub SHA_TimeSpanFormatShowsMilliseconds()
        Assert.Equal("02:05:03.250", SHA.TimeSpanFormat(New TimeSpan(0, 2, 5, 3, 250)))
    End Sub

    <Fact>
    Public Sub Version_EqualsSystemVersionWithSameParts()
        Assert.Equal(0, New ZENMEFEN.Version(1, 2, 3, 4).CompareTo(New System.Version(1, 2, 3, 4)))
    End Sub

    <Fact>
    Public Sub Subnet_PrefixChangeAndTopRange()
        Dim S As New Networking.Subnet("192.168.1.10/24")
        S.SlashNotationSubnetmask = 16
        Assert.True(S.IsInside(Net.IPAddress.Parse("192.168.2.5")))
        Dim Top As Net.IPAddress() = Networking.IPAddressRange.Parse("255.255.255.254-255.255.255.255").GetRangeList
        Assert.Equal("255.255.255.255", Top(1).ToString)
    End Sub

    <Fact>
    Public Sub Crypt_RoundTripsTaggedValuesInsideText()
        Dim Enc As String = Crypt.GetEncryptedString("secret", "PWS", True)
        Assert.DoesNotContain("secret", Enc)
        Assert.Equal("Password=secret;", Crypt.DecryptAll("Password=" & Enc & ";"))
        Assert.Equal(Enc, Crypt.GetEncryptedString("secret", "PWS", True))
    End Sub

    ''' <summary>
    ''' Runs C# statements with mono's csharp in a process of its own and returns what they printed.
    ''' Unlike the test host, such a process ends on an exception left on a thread-pool thread.
    ''' </summary>
    Private Shared Function RunInOwnProcess(ByVal Code As String) As String
        Dim Script As String = TempFile("run.cs")
        File.WriteAllText(Script, Code)
        Dim Info As New ProcessStartInfo("csharp", String.Format("-r:""{0}"" ""{1}""", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ZENMEFEN.dll"), Script)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        Using P As Process = Process.Start(Info)
            Dim Output As String = P.StandardOutput.ReadToEnd()
            P.WaitForExit()
            Return Output
        End Using
    End Function

    <Fact>
    Public Sub ServerConnection_DataReceivedHandlerErrorIsReportedAndReadingGoesOn()
        Dim Output As String = RunInOwnProcess(<![CDATA[
var Errors = new System.Threading.SemaphoreSlim(0);
var Received = new System.Collections.Concurrent.BlockingCollection<string>();
var Server = new ZENMEFEN.TCPServer(System.Net.IPAddress.Parse("127.0.0.52"), 4380);
Server.Exception += (s, e) => Errors.Release();
Server.DataReceived += (ref ZENMEFEN.ServerConnection c) => { var d = c.ReceivedString; if (d == "first") throw new InvalidOperationException("handler"); Received.Add(d); };
var Client = new System.Net.Sockets.TcpClient("127.0.0.52", 4380);
Client.GetStream().Write(System.Text.Encoding.ASCII.GetBytes("first"), 0, 5);
Console.WriteLine("error reported: " + Errors.Wait(5000));
System.Threading.Thread.Sleep(500);
Client.GetStream().Write(System.Text.Encoding.ASCII.GetBytes("second"), 0, 6);
string Got; Received.TryTake(out Got, 5000);
Console.WriteLine("then received: " + Got);
]]>.Value)
        Assert.Contains("error reported: True", Output)
        Assert.Contains("then received: second", Output)
    End Sub

    <Fact>
    Public Sub TCPServer_ConnectionOpenHandlerErrorIsReportedAndAcceptingGoesOn()
        Dim Errors As New Concurrent.BlockingCollection(Of Exception)
        Dim Opened As New Concurrent.BlockingCollection(Of ServerConnection)
        Using Server As New TCPServer(Net.IPAddress.Parse("127.0.0.52"), 4381) With {.ThrowExceptions = True}
            AddHandler Server.Exception, Sub(s, e) Errors.Add(e.Exception)
            AddHandler Server.ConnectionOpen, Sub(ByRef c As ServerConnection)
                                                  Opened.Add(c)
                                                  If Opened.Count = 1 Then Throw New InvalidOperationException("handler")
                                              End Sub
            Using First As New Net.Sockets.TcpClient("127.0.0.52", 4381), Second As New Net.Sockets.TcpClient("127.0.0.52", 4381)
                Dim Ex As Exception = Nothing
                Assert.True(Errors.TryTake(Ex, 5000))
                Assert.Equal("handler", Ex.Message)
                Assert.True(Opened.TryTake(Nothing, 5000) AndAlso Opened.TryTake(Nothing, 5000))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub GeoDD_KeepsTheFractionOfTheDegrees()
        Assert.Equal(String.Format("S {0:N6}°", 45.464211), New Geo.DD(-45.464211, Geo.CoordinateEnum.Latitude).ToString(Geo.HemisphereRepresentationEnum.Hemisphere, 6))
    End Sub

    <Fact>
    Public Sub Length_NanometersOfOneMillimeter()
        Assert.Equal(1000000L, Length.FromMm(1).Nanometers)
        Assert.Equal(1D, New Length With {.Nanometers = 1000000}.Millimeters)
    End Sub

    <Fact>
    Public Sub Measures_RectanglesCrossingLikeAPlusAreTouching()
        Assert.True(Drawing2.Measures.AreRectTouching(New Rectangle(0, 10, 30, 10), New Rectangle(10, 0, 10, 30)))
        Assert.True(Drawing2.Measures.AreRectTouching(New RectangleF(0, 10, 30, 10), New RectangleF(10, 0, 10, 30)))
        Assert.False(Drawing2.Measures.AreRectTouching(New Rectangle(0, 10, 30, 10), New Rectangle(31, 0, 10, 30)))
    End Sub

    <Fact>
    Public Sub Length_MicrometersAgreeWithMillimeters()
        Assert.Equal(1000D, Length.FromMm(1).Micrometers)
        Assert.Equal(1D, Length.Fromμm(1000).Millimeters)
    End Sub
End Class
