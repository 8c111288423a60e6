Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Worker of ZTermsDiscoverer. It sends one discovery datagram to DiscoveryAddress:Port and, until
''' the timeout, collects every endpoint that answers from that port with a terminal packet.
''' The datagram is a plain ZPacket over UDP: ReadOption (0x000B), SessionID 0, ReplyID 0, data
''' "~SerialNumber" & NUL. Any well-formed reply with ReplyID 0 (Reply_OK, Reply_Error,
''' Reply_Unauthorized...) counts as a terminal found.
''' </summary>
Friend Class DiscovererThread
    Inherits ThreadBase

    ''' <summary>
    ''' Address the discovery is sent to: the environment variable ZTERM_DISCOVERY_ADDRESS (read at each run) if set,
    ''' else the local broadcast address.
    ''' </summary>
    Public Shared ReadOnly Property DiscoveryAddress As IPAddress
        Get
            Return IPAddress.Parse(If(Environment.GetEnvironmentVariable("ZTERM_DISCOVERY_ADDRESS"), "255.255.255.255"))
        End Get
    End Property

    Private ReadOnly Owner As ZTermsDiscoverer
    Private ReadOnly Port As Integer
    Private ReadOnly Devices As List(Of IPEndPoint)
    Private TimeoutMSec As Integer
    Private pOperationCompleted As Boolean = False

    Public Sub New(ByVal Owner As ZTermsDiscoverer, ByVal Port As Integer, ByVal Devices As List(Of IPEndPoint))
        MyBase.New()
        Me.Owner = Owner
        Me.Port = Port
        Me.Devices = Devices
    End Sub

    Public Overloads Sub Start(ByVal TimeoutMSec As Integer)
        Me.TimeoutMSec = TimeoutMSec
        pOperationCompleted = False
        MyBase.Start()
    End Sub

    ''' <summary>
    ''' True once the run has ended, found devices or not.
    ''' </summary>
    Public ReadOnly Property OperationCompleted As Boolean
        Get
            Return pOperationCompleted
        End Get
    End Property

    Protected Overrides Sub ThreadProc()
        Try
            Using Client As New UdpClient(AddressFamily.InterNetwork)
                Client.EnableBroadcast = DiscoveryAddress.Equals(IPAddress.Broadcast)
                Dim Buf() As Byte = New ZPacket(ZPacket.CommandEnum.ReadOption, 0, 0, System.Text.Encoding.Default.GetBytes("~SerialNumber" & Chr(0))).GetRawBuf()
                Client.Send(Buf, Buf.Length, New IPEndPoint(DiscoveryAddress, Port))

                Dim EndTime As Date = Now.AddMilliseconds(TimeoutMSec)
                Do While Not EndRequest AndAlso Now < EndTime
                    If Client.Available > 0 Then
                        Dim Remote As New IPEndPoint(IPAddress.Any, 0), Reply() As Byte
                        Try
                            Reply = Client.Receive(Remote)
                        Catch ex As SocketException ' e.g. port unreachable reported back
                            Continue Do
                        End Try
                        If Reply.Length >= 8 AndAlso Remote.Port = Port AndAlso New ZPacket(Reply, Remote, ZPacket.ProtocolEnum.UDP).ReplyID = 0 AndAlso Not Devices.Contains(Remote) Then
                            Devices.Add(Remote)
                            Owner.OnDeviceFound(Remote)
                        End If
                    Else
                        System.Threading.Thread.Sleep(20)
                    End If
                Loop
            End Using
        Finally
            pOperationCompleted = True
        End Try
    End Sub
End Class
