' ZTermStub: stand-in for an attendance terminal (a device that can't be had here).
' Console program answering on a loopback address, over UDP and TCP, the terminal protocol that
' ZENMEFEN.ZLib's ZTerm speaks. Usage and data file format: see Usage below and terminal1.txt.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>One protocol packet: [Command u16][Checksum u16][SessionID u16][ReplyID u16][Data], little-endian.</summary>
Public Class Pkt
    Public Command As UShort
    Public SessionID As UShort
    Public ReplyID As UShort
    Public Data As Byte() = New Byte() {}

    Public Sub New(Command As UShort, SessionID As UShort, ReplyID As UShort, Optional Data As Byte() = Nothing)
        Me.Command = Command
        Me.SessionID = SessionID
        Me.ReplyID = ReplyID
        If Data IsNot Nothing Then Me.Data = Data
    End Sub

    ''' <summary>Parses Length bytes from Offset; Nothing when too short or the checksum is wrong.</summary>
    Public Shared Function Parse(Buf As Byte(), Offset As Integer, Length As Integer) As Pkt
        If Length < 8 Then Return Nothing
        Dim Raw(Length - 1) As Byte
        Array.Copy(Buf, Offset, Raw, 0, Length)
        Dim Chk As UShort = BitConverter.ToUInt16(Raw, 2)
        Raw(2) = 0 : Raw(3) = 0
        If Checksum(Raw) <> Chk Then Return Nothing
        Dim P As New Pkt(BitConverter.ToUInt16(Raw, 0), BitConverter.ToUInt16(Raw, 4), BitConverter.ToUInt16(Raw, 6))
        ReDim P.Data(Length - 9)
        Array.Copy(Raw, 8, P.Data, 0, Length - 8)
        Return P
    End Function

    ''' <summary>Raw bytes; TCP puts 50 50 82 7D + Int32 length in front.</summary>
    Public Function GetBytes(Tcp As Boolean) As Byte()
        Dim Raw(7 + Data.Length) As Byte
        Array.Copy(BitConverter.GetBytes(Command), 0, Raw, 0, 2)
        Array.Copy(BitConverter.GetBytes(SessionID), 0, Raw, 4, 2)
        Array.Copy(BitConverter.GetBytes(ReplyID), 0, Raw, 6, 2)
        Array.Copy(Data, 0, Raw, 8, Data.Length)
        Array.Copy(BitConverter.GetBytes(Checksum(Raw)), 0, Raw, 2, 2)
        If Not Tcp Then Return Raw
        Dim Framed(Raw.Length + 7) As Byte
        Framed(0) = &H50 : Framed(1) = &H50 : Framed(2) = &H82 : Framed(3) = &H7D
        Array.Copy(BitConverter.GetBytes(Raw.Length), 0, Framed, 4, 4)
        Array.Copy(Raw, 0, Framed, 8, Raw.Length)
        Return Framed
    End Function

    ''' <summary>16-bit ones'-complement sum (odd last byte as low byte), inverted.</summary>
    Public Shared Function Checksum(Raw As Byte()) As UShort
        Dim Sum As Long = 0
        For I As Integer = 0 To Raw.Length - 1 Step 2
            Sum += Raw(I) + If(I + 1 < Raw.Length, CInt(Raw(I + 1)) << 8, 0)
            Sum = (Sum And &HFFFF) + (Sum >> 16)
        Next
        Return CUShort((Not Sum) And &HFFFF)
    End Function
End Class

''' <summary>One client connection: a TCP connection or a UDP remote endpoint.</summary>
Public Class Session
    Public ID As UShort
    Public Authenticated As Boolean
    Public Blob As Byte()               ' pending bulk reply, from QueryData until FreeData
    Public Upload As MemoryStream       ' template being uploaded (PrepareData/Data)
    Public EventMask As UInteger        ' RegEvent flags
    Public Live As Boolean              ' between Connect and Disconnect
    Public Remote As String
    Public Send As Action(Of Pkt)
End Class

Module Program
    Private Term As Terminal
    Private Udp As UdpClient
    Private Tcp As TcpListener
    Private ReadOnly UdpSessions As New Dictionary(Of String, Session)
    Public Quiet As Boolean = False

    Function Main(Args As String()) As Integer
        Dim Address As String = "127.0.0.1", Port As Integer = 0, DataFile As String = Nothing, Frag As Integer = 1024
        Try
            Dim I As Integer = 0
            While I < Args.Length
                Select Case Args(I)
                    Case "-a", "--address" : I += 1 : Address = Args(I)
                    Case "-p", "--port" : I += 1 : Port = CInt(Args(I))
                    Case "-f", "--fragment" : I += 1 : Frag = CInt(Args(I))
                    Case "-q", "--quiet" : Quiet = True
                    Case "-h", "--help", "/?" : Return Usage()
                    Case Else : DataFile = Args(I)
                End Select
                I += 1
            End While
            If Address.Contains(":") Then
                Port = CInt(Address.Substring(Address.IndexOf(":") + 1))
                Address = Address.Substring(0, Address.IndexOf(":"))
            End If
            Dim IP As IPAddress = IPAddress.Parse(Address)
            If Not IPAddress.IsLoopback(IP) OrElse Frag < 1 OrElse Frag > 32000 Then Return Usage()

            Term = New Terminal(DataFile, Frag)
            ' The command line wins over the data file's network options
            Term.SetOption("IPAddress", IP.ToString)
            If Port <> 0 Then Term.SetOption("UDPPort", CStr(Port)) : Term.SetOption("TCPPort", CStr(Port))
            Listen()
        Catch ex As Exception
            Console.Error.WriteLine("ZTermStub: " & ex.Message)
            Return 2
        End Try

        ' Console commands, e.g. "punch 1001", "rfid 123456", "dump"; stdin closed: just keep serving
        Do
            Dim Line As String = Console.ReadLine()
            If Line Is Nothing Then Thread.Sleep(Timeout.Infinite)
            SyncLock Term
                Console.WriteLine(Term.ConsoleCommand(Line))
            End SyncLock
        Loop
    End Function

    Private Function Usage() As Integer
        Console.Error.WriteLine("ZTermStub - stand-in for an attendance terminal (loopback only)" & vbLf &
            "usage: mono ZTermStub.exe [datafile] [-a 127.0.0.x[:port]] [-p port] [-f fragment] [-q]" & vbLf &
            "  -p  UDP and TCP port (default: the data file's UDPPort/TCPPort, else 4370)" & vbLf &
            "  -f  bulk replies longer than this many bytes go chunked (default 1024)" & vbLf &
            "stdin: punch <code> [verify] [state] [workcode] | rfid <card> | dump")
        Return 1
    End Function

    ''' <summary>(Re)binds UDP and TCP to the terminal's IPAddress, UDPPort and TCPPort options.</summary>
    Private Sub Listen()
        If Udp IsNot Nothing Then Udp.Close()
        If Tcp IsNot Nothing Then Tcp.Stop()
        Dim IP As IPAddress = IPAddress.Parse(Term.GetOption("IPAddress"))
        Udp = New UdpClient(New IPEndPoint(IP, CInt(Term.GetOption("UDPPort"))))
        Tcp = New TcpListener(IP, CInt(Term.GetOption("TCPPort")))
        Tcp.Start()
        StartThread(AddressOf UdpLoop, Udp)
        StartThread(AddressOf AcceptLoop, Tcp)
        Console.WriteLine("ZTermStub {0} listening on {1} UDP {2} TCP {3}", Term.GetOption("~SerialNumber"), IP, Term.GetOption("UDPPort"), Term.GetOption("TCPPort"))
    End Sub

    Private Sub StartThread(Body As Action(Of Object), State As Object)
        Dim T As New Thread(Sub() Body(State))
        T.IsBackground = True
        T.Start()
    End Sub

    Private Sub UdpLoop(State As Object)
        Dim U As UdpClient = CType(State, UdpClient)
        Do
            Dim Remote As New IPEndPoint(IPAddress.Any, 0), Buf As Byte()
            Try
                Buf = U.Receive(Remote)
            Catch ex As ObjectDisposedException
                Exit Do
            Catch ex As SocketException
                If U IsNot Udp Then Exit Do Else Continue Do
            End Try
            If Buf.Length = 0 Then Continue Do          ' keep-alive datagram: no reply
            Dim P As Pkt = Pkt.Parse(Buf, 0, Buf.Length)
            If P Is Nothing Then Log(Remote.ToString, "UDP bad packet dropped") : Continue Do
            Dim S As Session = Nothing
            SyncLock Term
                If Not UdpSessions.TryGetValue(Remote.ToString, S) Then
                    S = New Session With {.Remote = "UDP " & Remote.ToString}
                    Dim R As IPEndPoint = Remote
                    S.Send = Sub(X As Pkt)
                                 Dim B As Byte() = X.GetBytes(False)
                                 U.Send(B, B.Length, R)
                             End Sub
                    UdpSessions(Remote.ToString) = S
                End If
                Serve(S, P)
            End SyncLock
        Loop
    End Sub

    Private Sub AcceptLoop(State As Object)
        Dim L As TcpListener = CType(State, TcpListener)
        Do
            Try
                Dim C As TcpClient = L.AcceptTcpClient()
                StartThread(AddressOf TcpLoop, C)
            Catch ex As Exception
                Exit Do
            End Try
        Loop
    End Sub

    ''' <summary>Reads frames 50 50 82 7D + Int32 length + packet; resynchronises on the marker.</summary>
    Private Sub TcpLoop(State As Object)
        Dim C As TcpClient = CType(State, TcpClient)
        Dim Stream As NetworkStream = C.GetStream()
        Dim S As New Session With {.Remote = "TCP " & C.Client.RemoteEndPoint.ToString}
        S.Send = Sub(X As Pkt)
                     Dim B As Byte() = X.GetBytes(True)
                     SyncLock Stream
                         Stream.Write(B, 0, B.Length)
                     End SyncLock
                 End Sub
        Dim Buf As New List(Of Byte), Chunk(65535) As Byte
        Try
            Do
                Dim N As Integer = Stream.Read(Chunk, 0, Chunk.Length)
                If N <= 0 Then Exit Do
                Buf.AddRange(Chunk.Take(N))
                Do While Buf.Count >= 8
                    If Buf(0) <> &H50 OrElse Buf(1) <> &H50 OrElse Buf(2) <> &H82 OrElse Buf(3) <> &H7D Then
                        Buf.RemoveAt(0)
                        Continue Do
                    End If
                    Dim Len As Integer = BitConverter.ToInt32(Buf.ToArray(), 4)
                    If Len < 8 OrElse Len > 1048576 Then Buf.RemoveAt(0) : Continue Do
                    If Buf.Count < Len + 8 Then Exit Do
                    Dim P As Pkt = Pkt.Parse(Buf.ToArray(), 8, Len)
                    Buf.RemoveRange(0, Len + 8)
                    If P Is Nothing Then Log(S.Remote, "bad packet dropped") : Continue Do
                    SyncLock Term
                        Serve(S, P)
                    End SyncLock
                Loop
            Loop
        Catch ex As Exception
            Log(S.Remote, "closed: " & ex.Message)
        Finally
            SyncLock Term
                Term.Forget(S)
            End SyncLock
            C.Close()
        End Try
    End Sub

    ''' <summary>Hands the packet to the terminal and sends its replies in order.</summary>
    Private Sub Serve(S As Session, P As Pkt)
        Dim Replies As List(Of Pkt) = Term.Handle(S, P)
        Log(S.Remote, String.Format("cmd 0x{0:X4} sess 0x{1:X4} reply {2} data {3} -> {4}", P.Command, P.SessionID, P.ReplyID, P.Data.Length,
            String.Join(",", Replies.Select(Function(R) "0x" & R.Command.ToString("X4")))))
        Try
            For Each R As Pkt In Replies
                S.Send(R)
            Next
        Catch ex As Exception
            Log(S.Remote, "send failed: " & ex.Message)
        End Try
        If Not S.Live Then
            For Each K As String In UdpSessions.Keys.ToList()
                If UdpSessions(K) Is S Then UdpSessions.Remove(K)
            Next
        End If
        ' A new address or port written by the PC takes effect after Disconnect or Restart
        If Term.MovePending Then
            Term.MovePending = False
            Try
                Listen()
            Catch ex As Exception
                Log(S.Remote, "cannot listen on the new address: " & ex.Message)
            End Try
        End If
    End Sub

    Public Sub Log(Remote As String, Text As String)
        If Not Quiet Then Console.WriteLine("{0:HH:mm:ss.fff} {1} {2}", Date.Now, Remote, Text)
    End Sub

End Module
