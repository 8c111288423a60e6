Imports System.Net
Imports System.Net.Sockets

'''--------------------------------------------------------------------------
''' <summary>
''' Questa classe consente di creare un server in grado di accettare
''' connessioni in entrata.
''' Per ogni connessione accettata, viene creato un oggetto ServerConnection 
''' che restituisce un riferimento ad un socket.
''' 
''' Un server in ascolto accetterà connessioni e ne memorizzerà all'infinito. 
''' Dovrà essere l'utente a occuparsi di fermare/disconnettere il server.
''' 
''' Eventi che vengono lanciati in automatico dalla classe:
''' - ConnectionClosed : lacio ogni volta che uno dei client connessi si
'''                      disconnette. 
''' - ConnectionOpen : lanciato ogni volta che una nuova connessione
'''                    viene accettata.
''' - DataReceived : lanciato ogni volta che un client connesso al server
'''                  invia qualcosa. In base al tipo di connessione richiesta
'''                  scelta o definita, questo evento permetterà di leggere
'''                  tutto il contenuto di data o solo la prima riga di data.
''' - DataSent : lanciato ogni volta che un client connesso riceve un pacchetto
'''               inviato dal server. Può permettere di capire se invii
'''               massivi ad altri client sono completati o meno.
''' - Exception : lanciata ogni volta che si presenta un'eccezione in gestione 
'''               della comunicazione server.
''' 
''' Se un utente di questa classe vuole definire un proprio tipo di connessione
''' dovrà definire una funzione che restituisca un oggetto che eredita 
''' la classe astratta ServerConnection. Tale oggetto poi dovrà essere
''' registrato sul relativo delegate CreateConnectionDelegate nella classe
''' TCPServer.
''' 
''' - Server.CreateConnectionDelegate = CreateConnection
'''   
''' Dove per esempio creare la classe il proprio tipo di connessione
''' sarebbe possibile crearla così:
''' 
''' Public Function CreateConnection(ByRef sock As Socket,
'''                                  ByRef OnDisconnect As OnDisconnect,
'''                                  ByRef OnDataSent As OnDataSent,
'''                                  ByRef OnDataReceived As OnDataReceived
'''                                 ) As ServerConnection
''' Dim myconn As New MyCustomConnectionType(sock, OnDisconnect, OnDataSent, OnDataReceived)
'''             myconn.MyCustomProperty="..."
'''             return myconn
''' End Function
''' </summary>
'''--------------------------------------------------------------------------
Public Class TCPServer
    Implements IDisposable

    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' Eventi esposti da questa classe.
    ''' </summary>
    ''' ----------------------------------------------------------------------
    Public Class ExceptionEventArgs
        Inherits EventArgs
        Public Exception As Exception
        Public Sub New(ByVal Ex As Exception)
            Exception = Ex
        End Sub
    End Class
    Public Delegate Sub ExceptionEventHandler(ByVal sender As Object, ByVal e As ExceptionEventArgs)
    Public Event Exception As ExceptionEventHandler

    Public Delegate Sub DataReceivedEventHandler(ByRef Connection As ServerConnection)
    Public Event DataReceived As DataReceivedEventHandler

    Public Delegate Sub DataSentEventHandler(ByRef Connection As ServerConnection, ByRef SentBuffer() As Byte, SentSynchro As Boolean)
    Public Event DataSent As DataSentEventHandler

    Public Delegate Sub ConnectionClosedEventHandler(ByRef Connection As ServerConnection)
    Public Event ConnectionClosed As ConnectionClosedEventHandler

    Public Delegate Sub ConnectionOpenEventHandler(ByRef Connection As ServerConnection)
    Public Event ConnectionOpen As ConnectionOpenEventHandler

    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' Membri gestiti da questa classe
    ''' </summary>
    ''' ----------------------------------------------------------------------
    Private IsDisposed As Boolean = False

    Protected Sock As Socket = New Socket(AddressFamily.InterNetwork, _
                                          SocketType.Stream, _
                                          ProtocolType.Tcp)

    ''' <summary>
    ''' The synchronized wrapper is needed because entries are added from accept callbacks and
    ''' removed from disconnection callbacks on different threads.
    ''' </summary>
    Protected Clients As Hashtable = Hashtable.Synchronized(New Hashtable)

    Protected LocalEP As IPEndPoint

    Protected prvCreateConnection As CreateConnection

    ''' <summary>
    ''' Exceptions raised while announcing a new connection go to the Exception event whatever
    ''' this is set to: they arise on a thread-pool thread, where no caller could catch them.
    ''' </summary>
    Public ThrowExceptions As Boolean = False

    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' Proprietà di classe
    ''' </summary>
    ''' ----------------------------------------------------------------------
    Public ReadOnly Property Socket() As Socket
        Get
            Socket = Sock
        End Get
    End Property

    ' Protected ArrayList nativo .NET per assicurare il corretto set
    ' di informazioni su di esse indipendentemente dal valore di 
    ' Option Strict adottato.
    Default Public ReadOnly Property Client(ByVal Index As Integer) As ServerConnection
        Get
            ' The values are copied into a new ArrayList on every call. The order follows the
            ' hashtable's internal order, not the order of connection, so an index is not
            ' stable across connects and disconnects. An index outside 0 to ClientsCount - 1
            ' throws ArgumentOutOfRangeException.
            Client = New ArrayList(Clients.Values).Item(Index)
        End Get
    End Property

    Default Public ReadOnly Property Client(ByVal ClientIPEndPoint As IPEndPoint) As ServerConnection
        Get
            ' IPEndPoint compares by address and port, so an endpoint built separately finds
            ' the same entry. An unknown endpoint returns Nothing.
            Client = Clients.Item(ClientIPEndPoint)
        End Get
    End Property

    Default Public ReadOnly Property Client(ByVal AddressAndPort As String) As ServerConnection
        Get
            Dim remIPString As String = AddressAndPort.Substring(0, AddressAndPort.IndexOf(":"))
            Dim remPort As String = AddressAndPort.Substring(remIPString.Length + 1)
            Dim remIP As IPAddress = IPAddress.Parse(remIPString)
            Dim remPortI As Integer = Integer.Parse(remPort)
            Dim remEP As IPEndPoint = New IPEndPoint(remIP, remPortI)
            Client = Clients.Item(remEP)
        End Get
    End Property

    Public ReadOnly Property ClientsCount() As Integer
        Get
            ClientsCount = Clients.Count
        End Get
    End Property

    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' Costruttori di classe
    ''' </summary>
    ''' ----------------------------------------------------------------------
    Public Sub New(ByVal IPAddr As IPAddress, ByVal Port As Integer)
        LocalEP = New IPEndPoint(IPAddr, Port)
        ' The listener must be bound and listening before BeginAccept is called from
        ' InitAcceptRecursion.
        Sock.Blocking = False
        Sock.Bind(LocalEP)
        ' Up to 16 pending connections can wait in the queue while no accept is outstanding.
        Sock.Listen(16)
        InitAcceptRecursion()
    End Sub

    Public Sub New(ByVal Port As Integer)
        MyClass.New(IPAddress.Any, Port)
    End Sub

    Public Sub New()
        ' With no arguments, the server listens on port 23 on all IPv4 interfaces.
        MyClass.New(23)
    End Sub

    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' Gestione delegates
    ''' </summary>
    ''' ----------------------------------------------------------------------
    Public Property CreateConnectionDelegate() As CreateConnection
        Get
            CreateConnectionDelegate = prvCreateConnection
        End Get
        Set(ByVal value As CreateConnection)
            prvCreateConnection = value
        End Set
    End Property

    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' Gestione private della classe
    ''' </summary>
    ''' ----------------------------------------------------------------------
    Protected Sub InitAcceptRecursion()
        Sock.BeginAccept(New AsyncCallback(AddressOf AcceptCallback), Sock)
    End Sub

    Protected Sub AcceptCallback(ByVal ar As IAsyncResult)
        ' Runs on a thread-pool thread. Handlers of ConnectionOpen, DataReceived and the other
        ' events are therefore not on the UI thread, and Windows Forms controls must be
        ' updated through Invoke.
        Dim clientSock As Socket
        Try
            clientSock = CType(ar.AsyncState, Socket).EndAccept(ar)
        Catch ex As Exception
            ' After Dispose the listener is closed and no further accept is started.
            If IsDisposed OrElse TypeOf ex Is ObjectDisposedException Then Return
            RaiseEvent Exception(Me, New ExceptionEventArgs(ex))
            InitAcceptRecursion()
            Return
        End Try
        Dim clientConnection As ServerConnection
        If (prvCreateConnection Is Nothing) Then
            Dim p1 As New OnDisconnect(AddressOf OnDisconnection)
            Dim p2 As New OnDataSent(AddressOf OnDataSent)
            Dim p3 As New OnDataReceived(AddressOf OnDataReceived)
            clientConnection = New ServerConnection(clientSock, p1, p2, p3)
        Else
            Dim p1 As New OnDisconnect(AddressOf OnDisconnection)
            Dim p2 As New OnDataSent(AddressOf OnDataSent)
            Dim p3 As New OnDataReceived(AddressOf OnDataReceived)
            ' The factory receives the server's own callbacks. A custom connection must pass
            ' them on to ServerConnection for disconnection, send and receive to reach this
            ' class.
            clientConnection = prvCreateConnection.Invoke(clientSock, p1, p2, p3)
        End If
        AddHandler clientConnection.ExceptionThrown, AddressOf OnExceptionThrown
        ' The key is the client's remote endpoint. OnDisconnection removes the entry using
        ' GetRemoteEndPoint, so both must give equal endpoints for the entry to leave Clients.
        Clients.Add(CType(clientSock.RemoteEndPoint, IPEndPoint), clientConnection)
        ' An exception from a ConnectionOpen handler is reported through the Exception event and
        ' not rethrown: this callback runs on a thread-pool thread with no caller.
        Try
            RaiseEvent ConnectionOpen(clientConnection)
            ' Accepting is re-armed only after ConnectionOpen returns, so a slow handler
            ' delays the next accept. Connections waiting meanwhile queue in the listen
            ' backlog.
            InitAcceptRecursion()
        Catch ex As Exception
            RaiseEvent Exception(Me, New ExceptionEventArgs(ex))
            If Not IsDisposed Then InitAcceptRecursion()
        End Try
    End Sub

    Protected Sub OnDisconnection(ByRef ServerConn As ServerConnection)
        ' The event is raised before removal, so ConnectionClosed handlers can still find the
        ' connection in Clients and ClientsCount still includes it.
        RaiseEvent ConnectionClosed(ServerConn)
        Clients.Remove(ServerConn.GetRemoteEndPoint)
    End Sub

    Protected Sub OnDataReceived(ByRef Connection As ServerConnection)
        RaiseEvent DataReceived(Connection)
    End Sub

    Protected Sub OnDataSent(ByRef Connection As ServerConnection,
                             ByRef TXBuffer As Byte(),
                             ByVal SentSynchro As Boolean)
        RaiseEvent DataSent(Connection, TXBuffer, SentSynchro)
    End Sub

    Public Sub OnExceptionThrown(ByVal sender As Object, ByVal e As ServerConnection.ExceptionEventArgs)
        RaiseEvent Exception(Me, New ExceptionEventArgs(e.Exception))
    End Sub

    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' Gestione pubblica della classe
    ''' </summary>
    ''' ----------------------------------------------------------------------
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Only the listening socket is closed. Connections already stored in Clients are left
        ' open.
        IsDisposed = True
        If (Not Sock Is Nothing) Then
            Sock.Close()
        End If
    End Sub

End Class
