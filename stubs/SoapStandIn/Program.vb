' SoapStandIn: local stand-in for the SOAP services the program calls (servers that can't be had here).
' An HTTP server on a loopback address answering SOAP 1.1 POSTs by their SOAPAction, with the element names
' of 006's PWService and AppWebService client classes:
'   CheckUpdates  (PWService.SWUpdatesSoap)         from updates.txt: the versions newer than the caller's
'   DeviceGetInfo (AppWebService.AppWebServiceSoap) from devices.txt: the device with that serial number
' and GET /download/<name> (the DownloadURL it hands out, or an assist URL pointing here). A download is sent
' slowly and its last byte is held back until the caller gives up (the connection is dropped after 10 minutes),
' so the program, which runs what it downloads, never gets a finished file from here.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports System.Xml

Module Program
    Private Const Ns As String = "http://service.ralrovel.net/"
    Private Const SoapNs As String = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Const XsiNs As String = "http://www.w3.org/2001/XMLSchema-instance"
    Private Updates As List(Of String())
    Private ReadOnly Devices As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase)
    Private Prefix As String

    Function Main(Args As String()) As Integer
        Dim Address As String = "127.0.0.1", Port As Integer = 0, Dir As String = AppDomain.CurrentDomain.BaseDirectory
        Dim UpdatesFile As String = Path.Combine(Dir, "updates.txt"), DevicesFile As String = Path.Combine(Dir, "devices.txt")
        Try
            Dim I As Integer = 0
            While I < Args.Length
                Select Case Args(I)
                    Case "-a" : I += 1 : Address = Args(I)
                    Case "-u" : I += 1 : UpdatesFile = Args(I)
                    Case "-d" : I += 1 : DevicesFile = Args(I)
                    Case Else : If Not Integer.TryParse(Args(I), Port) Then Return Usage()
                End Select
                I += 1
            End While
            If Port <= 0 OrElse Not IPAddress.IsLoopback(IPAddress.Parse(Address)) Then Return Usage()
            Updates = ReadData(UpdatesFile)
            For Each D In ReadData(DevicesFile) : Devices(D(0)) = D : Next
            Prefix = String.Format("http://{0}:{1}/", Address, Port)
            Dim Listener As New HttpListener
            Listener.Prefixes.Add(Prefix)
            Listener.Start()
            Console.WriteLine("SoapStandIn listening on " & Prefix)
            Do
                Dim Ctx As HttpListenerContext = Listener.GetContext()
                ThreadPool.QueueUserWorkItem(Sub() Serve(Ctx))
            Loop
        Catch ex As Exception
            Console.Error.WriteLine("SoapStandIn: " & ex.Message)
            Return 2
        End Try
    End Function

    Private Function Usage() As Integer
        Console.Error.WriteLine("SoapStandIn - stand-in for the update and device-info SOAP services (loopback only)" & vbLf &
            "usage: mono SoapStandIn.exe <port> [-a 127.0.0.x] [-u updates.txt] [-d devices.txt]")
        Return 1
    End Function

    ''' <summary>"|"-separated fields of each line; blank and "#" lines skipped</summary>
    Private Function ReadData(File As String) As List(Of String())
        Return IO.File.ReadAllLines(File).Where(Function(L) L.Trim <> "" AndAlso Not L.StartsWith("#")).
            Select(Function(L) L.Split("|"c).Select(Function(F) F.Trim).ToArray).ToList
    End Function

    Private Function X(Name As String, ParamArray Content() As Object) As XElement
        Return New XElement(XName.Get(Name, Ns), Content)
    End Function

    Private Function Child(E As XElement, Name As String) As String
        Return E.Elements.First(Function(C) C.Name.LocalName = Name).Value
    End Function

    Private Sub Serve(Ctx As HttpListenerContext)
        Try
            If Ctx.Request.HttpMethod = "GET" AndAlso Ctx.Request.Url.AbsolutePath.StartsWith("/download/") Then
                SendDownload(Ctx.Response, Ctx.Request.Url.AbsolutePath)
                Return
            End If
            Dim Action As String = If(Ctx.Request.Headers("SOAPAction"), "").Trim(""""c)
            Dim Req As XElement = XDocument.Load(Ctx.Request.InputStream).Descendants(XName.Get("Body", SoapNs)).Elements.First
            Dim Resp As XElement
            Select Case Action.Substring(Action.LastIndexOf("/"c) + 1)
                Case "CheckUpdates" : Resp = CheckUpdates(Req)
                Case "DeviceGetInfo" : Resp = DeviceGetInfo(Req)
                Case Else
                    Console.WriteLine("unknown action " & Action)
                    Ctx.Response.StatusCode = 500
                    Ctx.Response.Close()
                    Return
            End Select
            Dim Body As New MemoryStream
            ' Entitize keeps the CRLFs of the change lists (an XML reader would turn them into LF)
            Using W As XmlWriter = XmlWriter.Create(Body, New XmlWriterSettings With {.Encoding = New UTF8Encoding(False), .NewLineHandling = NewLineHandling.Entitize})
                Call New XElement(XName.Get("Envelope", SoapNs), New XAttribute(XNamespace.Xmlns + "s", SoapNs), New XElement(XName.Get("Body", SoapNs), Resp)).WriteTo(W)
            End Using
            Ctx.Response.KeepAlive = False ' one request a connection: Mono's client was seen to hang reusing a kept-alive one
            Ctx.Response.ContentType = "text/xml; charset=utf-8"
            Ctx.Response.ContentLength64 = Body.Length
            Ctx.Response.OutputStream.Write(Body.ToArray, 0, CInt(Body.Length))
            Ctx.Response.Close()
        Catch ex As Exception
            Console.WriteLine("error: " & ex.Message)
            Try
                Ctx.Response.Abort()
            Catch
            End Try
        End Try
    End Sub

    Private Function PWVersion(V As Version) As XElement
        Return X("Version", X("Major", V.Major), X("Minor", V.Minor), X("Revision", V.Build), X("Build", V.Revision))
    End Function

    ''' <summary>Versions are compared as the program shows them: Major.Minor.Revision.Build</summary>
    Private Function CheckUpdates(Req As XElement) As XElement
        Dim Name As String = Child(Req, "SoftwareName")
        Dim V As XElement = Req.Elements.First(Function(C) C.Name.LocalName = "Version")
        Dim Caller As New Version(CInt(Child(V, "Major")), CInt(Child(V, "Minor")), CInt(Child(V, "Revision")), CInt(Child(V, "Build")))
        Dim Newer = Updates.Where(Function(U) String.Equals(U(0), Name, StringComparison.OrdinalIgnoreCase) AndAlso New Version(U(1)) > Caller).
            OrderBy(Function(U) New Version(U(1))).ToList
        Console.WriteLine("CheckUpdates {0} {1}: {2} newer", Name, Caller, Newer.Count)
        Dim Result As XElement = X("CheckUpdatesResult", X("UpdatesAvailable", Newer.Count > 0))
        If Newer.Count > 0 Then
            Result.Add(X("Updates", Newer.Select(Function(U) X("SoftwareUpdateInfo", PWVersion(New Version(U(1))),
                X("ReleaseDate", Date.ParseExact(U(2), "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)),
                X("Changelog", U(3).Replace(";", vbCrLf)), X("Bugfixes", U(4).Replace(";", vbCrLf))))),
                X("DownloadURL", Prefix & "download/" & Uri.EscapeDataString(Name & "Update.exe")))
        End If
        Return X("CheckUpdatesResponse", Result)
    End Function

    ''' <summary>Wire order of DeviceInfo: Model, SerialNumber, FirmwareVer, MacAddress, Platform, then the four dates (nil when unknown)</summary>
    Private Function DeviceGetInfo(Req As XElement) As XElement
        Dim SerialNumber As String = Child(Req, "SerialNumber")
        Dim D As String() = Nothing
        Console.WriteLine("DeviceGetInfo {0}: {1}", SerialNumber, If(Devices.TryGetValue(SerialNumber, D), "found", "unknown"))
        If D Is Nothing Then Return X("DeviceGetInfoResponse")
        Dim Nil As New XAttribute(XName.Get("nil", XsiNs), True)
        Return X("DeviceGetInfoResponse", New XAttribute(XNamespace.Xmlns + "i", XsiNs),
            X("DeviceGetInfoResult", X("Model", D(1)), X("SerialNumber", D(0)), X("FirmwareVer", D(2)), X("MacAddress", D(3)), X("Platform", D(4)),
              If(D(5) = "", X("ProductionDate", Nil), X("ProductionDate", Date.ParseExact(D(5), "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture))),
              X("DateRegistered", Nil), X("DateLastConnected", Nil), X("DateShipped", Nil)))
    End Function

    ''' <summary>1 MB of text at about 160 KB/s, all but the last byte; then waits and drops the connection</summary>
    Private Sub SendDownload(Resp As HttpListenerResponse, UrlPath As String)
        Const Size As Integer = 1 << 20, Chunk As Integer = 16384
        Dim Text As Byte() = Encoding.ASCII.GetBytes("SoapStandIn download stand-in, not a program." & vbLf)
        Dim Data(Chunk - 1) As Byte
        For I As Integer = 0 To Chunk - 1 : Data(I) = Text(I Mod Text.Length) : Next
        Console.WriteLine("GET " & UrlPath)
        Resp.ContentType = "application/octet-stream"
        Resp.ContentLength64 = Size
        Try
            For Sent As Integer = 0 To Size - 2 Step Chunk
                Resp.OutputStream.Write(Data, 0, Math.Min(Chunk, Size - 1 - Sent))
                Thread.Sleep(100)
            Next
            Console.WriteLine("held back the last byte of " & UrlPath)
            Thread.Sleep(TimeSpan.FromMinutes(10))
        Catch ex As Exception
            Console.WriteLine("download of {0} ended by the caller", UrlPath)
        End Try
        Resp.Abort()
    End Sub

End Module
