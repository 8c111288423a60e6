Imports System.Threading
Imports ZENMEFEN.SHA
Imports System.Reflection
Imports System.Text
Imports System.IO
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Windows.Forms

''' <summary>
''' Facade that owns one connection, at most one open transaction and the last command prepared,
''' for the provider chosen by DataProvider. Every command built or executed here is bound to
''' that shared connection and transaction, so one instance is meant to be used by one thread at
''' a time (see CrossThreadCheck).
''' </summary>
Public Class DataMaster
    Implements ICloneable

#Region " STATICHE "
    ''' <summary>
    ''' En-Us culture info per la generazione delle stringhe di filtro
    ''' </summary>
    ''' <remarks>Necessario per avere gli zeri iniziali nei decimali</remarks>
    Private Shared enUSCulture As New Globalization.CultureInfo("en-US")
#End Region

#Region " CONSTRUCTORS "
    Public Sub New()
        ' Default name only. Clone gets a new one, since Name is not copied.
        pName = "Datamaster created on " & Now.ToString("dd/MM/yyyy HH.mm.ss")
    End Sub
    Public Sub New(ConnectionString As String, DataProvider As DataProviderEnum)
        ' Each overload chains to the shorter one, so the default name is always set before
        ' the other fields.
        Me.New()
        Me.pConnectionString = ConnectionString
        Me.DataProvider = DataProvider
    End Sub
    Public Sub New(ConnectionString As String, DataProvider As DataProviderEnum, CommandTimeout As Integer)
        Me.New(ConnectionString, DataProvider)
        Me.CommandTimeout = CommandTimeout
    End Sub
    Public Sub New(ConnectionString As String, DataProvider As DataProviderEnum, CommandTimeout As Integer, CrossThreadCheck As Boolean)
        Me.New(ConnectionString, DataProvider, CommandTimeout)
        Me.CrossThreadCheck = CrossThreadCheck
    End Sub
#End Region

#Region " PROPERTIES "
    Public pName As String
    Public DataProvider As DataProviderEnum
    Protected pConnectionString As String
    Public CustomDataProviderTag As Object
    ''' <summary>
    ''' Seconds. Applied to every command this class creates or executes, overriding any timeout
    ''' set on the command beforehand.
    ''' </summary>
    Public CommandTimeout As Integer = 60

    ''' <summary>
    ''' Oggetto syncronizer
    ''' </summary>
    Protected pSyncronizer As String = ""

    ''' <summary>
    ''' Connessione al database
    ''' </summary>
    Protected pConnection As IDbConnection

    ''' <summary>
    ''' Ultimo comando eseguito
    ''' </summary>
    Protected pLastCommand As IDbCommand

    ''' <summary>
    ''' Data-ora dell'ultima esecuzione
    ''' </summary>
    Protected pLastCommandDate As Date = Nothing

    ''' <summary>
    ''' Transazione in uso
    ''' </summary>
    Protected pTransaction As IDbTransaction

    ''' <summary>
    ''' QuickFail abilitata
    ''' </summary>
    Protected pUseQuickFail As Boolean = False

    ''' <summary>
    ''' Dizionario di comandi
    ''' </summary>
    Protected pCommands As Dictionary(Of String, IDbCommand) = New Dictionary(Of String, IDbCommand)

    ''' <summary>
    ''' Effettua controllo sui thread che accedono alla facade
    ''' </summary>
    Protected pCrossThreadCheck As Boolean = False

    ''' <summary>
    ''' Thread che ha creato la factory (che la "possiede")
    ''' </summary>
    Protected pOwningThread As Threading.Thread = Threading.Thread.CurrentThread
#End Region

#Region " COSTANTI (ENUM) "
    ''' <summary>
    ''' Tipi di data-provider disponibili
    ''' </summary>
    Public Enum DataProviderEnum As Byte
        OLEDB = 0
        SQLServer = 1
        ODBC = 2
        SQLite = 3
        SQLServerCE = 4
        MySQL = 5
        MSOracle = 6
        SunOracle = 7
        ' Other names of SQLite and SQL Server used by callers.
        ein_SqliteAdoProvider = SQLite
        ManagedSQLite = SQLite
        SqlClient = SQLServer
        ''' <summary>
        ''' Custom means connection, adapter, invariant name and parameter derivation are
        ''' supplied through the events below.
        ''' </summary>
        Custom = 255
    End Enum

#End Region

#Region " CROSS-THREAD MANAGEMENT "
    ''' <summary>
    ''' Hands the instance to another thread. After this the creating thread fails the
    ''' cross-thread check.
    ''' </summary>
    Public Sub SetOwningThread(Thread As System.Threading.Thread)
        pOwningThread = Thread
    End Sub
    Public Sub SetOwningThread()
        SetOwningThread(System.Threading.Thread.CurrentThread)
    End Sub

    ''' <summary>
    ''' Thread che ha creato la factory (e quindi la "possiede")
    ''' </summary>
    Public ReadOnly Property OwningThread As Threading.Thread
        Get
            Return pOwningThread
        End Get
    End Property
    Public Property CrossThreadCheck As Boolean
        Get
            Return pCrossThreadCheck
        End Get
        Set(value As Boolean)
            pCrossThreadCheck = value
        End Set
    End Property

    ''' <summary>
    ''' Active only when CrossThreadCheck is True. The check compares Thread objects by
    ''' reference and runs in InitConnection, so every call that opens the connection goes
    ''' through it.
    ''' </summary>
    Protected Sub DoCrossThreadCheck()
        If Me.pCrossThreadCheck Then
            If Threading.Thread.CurrentThread IsNot Me.pOwningThread Then
                Throw New DatamasterCrossThreadCallException(Me, Me.pOwningThread, Threading.Thread.CurrentThread)
            End If
        End If
    End Sub

#End Region

#Region " EVENTI "

    Public Delegate Sub CreateCustomDataConnectionEventHandler(sender As Object, e As DataConnectionCreationEventArgs)
    Public Delegate Sub CreateCustomDataAdapterEventHandler(sender As Object, e As DataAdapterCreationEventArgs)
    Public Delegate Sub DeriveCustomCommandParametersEventHandler(sender As Object, e As IDbCommandEventArgs)
    Public Delegate Sub CreateCustomParamNameEventHandler(sender As Object, e As ParamNameCreationEventArgs)
    Public Delegate Sub GetCustomProviderInvariantNameEventHandler(sender As Object, e As ProviderInvariantNameEventArgs)
    Public Delegate Sub ExecuteCommandExceptionEventHandler(sender As Object, e As ExecuteCommandExceptionEventArgs)

    ''' <summary>
    ''' Evento custom per la creazione della connessione
    ''' </summary>
    Public Event CreateCustomDataConnection As CreateCustomDataConnectionEventHandler

    ''' <summary>
    ''' Evento custom per la creazione del data-adapter
    ''' </summary>
    Public Event CreateCustomDataAdapter As CreateCustomDataAdapterEventHandler

    ''' <summary>
    ''' Derivazione dei parametri del comando custom
    ''' </summary>
    Public Event DeriveCustomCommandParameters As DeriveCustomCommandParametersEventHandler

    ''' <summary>
    ''' Creazione del nome del parametro per i DataProviders custom
    ''' </summary>
    Public Event CreateCustomParamName As CreateCustomParamNameEventHandler

    ''' <summary>
    ''' es. System.Data.SqlClient
    ''' </summary>
    Public Event GetCustomProviderInvariantName As GetCustomProviderInvariantNameEventHandler

    ''' <summary>
    ''' Evento su errore di comando (es. ExecuteCommandsQueue)
    ''' </summary>
    Public Event ExecuteCommandException As ExecuteCommandExceptionEventHandler

#End Region

#Region " COSTRUZIONE PROVIDER: PRIVATE "
    Private Function GetSQLiteAssembly() As Assembly
        ' Static locals in an instance method are kept per instance, so each DataMaster
        ' resolves the assembly once, on first use. A copy in the application folder is
        ' preferred over a load by name.
        Static SQLiteAssembly As [Assembly] = Nothing
        Static SQLiteDLLPath As String = IO.Path.Combine(AppPath, "System.Data.SQLite.dll")
        If SQLiteAssembly Is Nothing Then
            If IO.File.Exists(SQLiteDLLPath) Then
                SQLiteAssembly = [Assembly].LoadFrom(SQLiteDLLPath)
            Else
                ' When neither lookup finds the assembly, the cached value stays Nothing and
                ' the next call tries again. Meanwhile CreateInstance on it fails with a
                ' NullReferenceException.
                SQLiteAssembly = [Assembly].LoadWithPartialName("System.Data.SQLite")
            End If
        End If
        Return SQLiteAssembly
    End Function

    Private Function GetSQLServerCEAssembly() As Assembly
        Static SQLServerCEAssembly As [Assembly] = Nothing
        Static SQLServerCEDLLPath As String = AppPath & "\System.Data.SqlServerCe.dll"
        If SQLServerCEAssembly Is Nothing Then
            If IO.File.Exists(SQLServerCEDLLPath) Then
                SQLServerCEAssembly = [Assembly].LoadFrom(SQLServerCEDLLPath)
            Else
                ' The fallback names one exact strong-named build. Load throws if that build
                ' is not available.
                SQLServerCEAssembly = [Assembly].Load("System.Data.SqlServerCe, Version=3.5.1.0, Culture=neutral, PublicKeyToken=89845dcd8080cc91")
            End If
        End If
        Return SQLServerCEAssembly
    End Function

    Private Function GetMySqlAssembly() As Assembly
        Static MySqlAssembly As Assembly = Nothing
        If MySqlAssembly Is Nothing Then
            ' Although declared inside the If, the Static local is still initialised only once
            ' per instance.
            Static MySqlDLLPath As String = AppPath & "\MySql.Data.dll"
            If IO.File.Exists(MySqlDllPath) Then
                MySqlAssembly = [Assembly].LoadFile(MySqlDllPath)
            Else
                MySqlAssembly = [Assembly].LoadWithPartialName("MySql.Data")
            End If
        End If
        Return MySqlAssembly
    End Function

    Private Function GetSunOracleAssembly() As Assembly
        Static SunOracleAssembly As Assembly = Nothing
        Static SunOracleDllPath As String = AppPath & "\Oracle.DataAccess.dll"
        If SunOracleAssembly Is Nothing Then
            If IO.File.Exists(SunOracleDllPath) Then
                SunOracleAssembly = [Assembly].LoadFile(SunOracleDllPath)
            Else
                SunOracleAssembly = [Assembly].LoadWithPartialName("Oracle.DataAccess")
            End If
        End If
        Return SunOracleAssembly
    End Function

    Private Function GetMSOracleAssembly() As Assembly
        Static MSOracleAssembly As Assembly = Nothing
        Static MSOracleDllPath As String = AppPath & "\System.Data.OracleClient.dll"
        If MSOracleAssembly Is Nothing Then
            If IO.File.Exists(MSOracleDllPath) Then
                MSOracleAssembly = [Assembly].LoadFile(MSOracleDllPath)
            Else
                MSOracleAssembly = [Assembly].Load("System.Data.OracleClient, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089")
            End If
        End If
        Return MSOracleAssembly
    End Function

    Private Function CreateSQLConnection(ConnectionString As String) As IDbConnection
        Return New System.Data.SqlClient.SqlConnection(ConnectionString)
    End Function

    Private Function CreateODBCConnection(ConnectionString As String) As IDbConnection
        Return New System.Data.Odbc.OdbcConnection(ConnectionString)
    End Function

    Private Function CreateOleDBConnection(ConnectionString As String) As IDbConnection
        Return New System.Data.OleDb.OleDbConnection(ConnectionString)
    End Function

    Private Function CreateSQLiteConnection(ConnectionString As String) As IDbConnection
        ' CreateInstance returns Nothing when the type name is not found in the assembly. The
        ' ConnectionString assignment then throws.
        Dim C As IDbConnection = CType(GetSQLiteAssembly.CreateInstance("System.Data.SQLite.SQLiteConnection"), IDbConnection)
        C.ConnectionString = ConnectionString
        Return C
    End Function

    Private Function CreateSQLServerCEConnection(ConnectionString As String) As IDbConnection
        Dim C As IDbConnection = CType(GetSQLServerCEAssembly.CreateInstance("System.Data.SqlServerCe.SqlCeConnection"), IDbConnection)
        C.ConnectionString = ConnectionString
        Return C
    End Function

    Private Function CreateMySQLConnection(ConnectionString As String) As IDbConnection
        Dim C As IDbConnection = CType(GetMySqlAssembly.CreateInstance("MySql.Data.MySqlClient.MySqlConnection"), IDbConnection)
        C.ConnectionString = ConnectionString
        Return C
    End Function

    Private Function CreateSunOracleConnection(ConnectionString As String) As IDbConnection
        Dim C As IDbConnection = CType(GetSunOracleAssembly.CreateInstance("Oracle.DataAccess.Client.OracleConnection"), IDbConnection)
        C.ConnectionString = ConnectionString
        Return C
    End Function

    Private Function CreateMSOracleConnection(ConnectionString As String) As IDbConnection
        Dim C As IDbConnection = CType(GetMSOracleAssembly.CreateInstance("System.Data.OracleClient.OracleConnection"), IDbConnection)
        C.ConnectionString = ConnectionString
        Return C
    End Function

    Private Function CreateSQLDataAdapter() As IDataAdapter
        Return New System.Data.SqlClient.SqlDataAdapter
    End Function

    Private Function CreateODBCDataAdapter() As IDataAdapter
        Return New System.Data.Odbc.OdbcDataAdapter
    End Function

    Private Function CreateOleDBDataAdapter() As IDataAdapter
        Return New System.Data.OleDb.OleDbDataAdapter
    End Function

    Private Function CreateSQLiteDataAdapter() As IDataAdapter
        Return CType(GetSQLiteAssembly.CreateInstance("System.Data.SQLite.SQLiteDataAdapter"), IDataAdapter)
    End Function

    Private Function CreateSQLServerCEDataAdapter() As IDataAdapter
        Return CType(GetSQLServerCEAssembly.CreateInstance("System.Data.SqlServerCe.SqlCeDataAdapter"), IDataAdapter)
    End Function

    Private Function CreateMySQLDataAdapter() As IDataAdapter
        Return CType(GetMySqlAssembly.CreateInstance("MySql.Data.MySqlClient.MySqlDataAdapter"), IDataAdapter)
    End Function

    Private Function CreateSunOracleDataAdapter() As IDataAdapter
        Return CType(GetSunOracleAssembly.CreateInstance("Oracle.DataAccess.Client.OracleDataAdapter"), IDataAdapter)
    End Function

    Private Function CreateMSOracleDataAdapter() As IDataAdapter
        Return CType(GetMSOracleAssembly.CreateInstance("System.Data.OracleClient.OracleDataAdapter"), IDataAdapter)
    End Function

    ''' <summary>
    ''' Deriving parameters runs a server round-trip on the shared connection. While a local
    ''' transaction is pending, SqlClient rejects commands not enlisted in it, so the
    ''' transaction is attached for the call and detached afterwards.
    ''' </summary>
    Private Sub DeriveSQLCommandParameters(ByVal Command As IDbCommand)
        Command.Connection = Me.Connection
        Command.Transaction = Me.Transaction
        System.Data.SqlClient.SqlCommandBuilder.DeriveParameters(CType(Command, SqlCommand))
        Command.Transaction = Nothing
    End Sub

    Private Sub DeriveODBCCommandParameters(ByVal Command As IDbCommand)
        Command.Connection = Me.Connection
        Command.Transaction = Me.Transaction
        System.Data.Odbc.OdbcCommandBuilder.DeriveParameters(CType(Command, System.Data.Odbc.OdbcCommand))
        Command.Transaction = Nothing
    End Sub

    Private Sub DeriveOleDBCommandParameters(ByVal Command As IDbCommand)
        Command.Connection = Me.Connection
        Command.Transaction = Me.Transaction
        System.Data.OleDb.OleDbCommandBuilder.DeriveParameters(CType(Command, System.Data.OleDb.OleDbCommand))
        Command.Transaction = Nothing
    End Sub
#End Region

#Region " FUNZIONI SHARED PER I PROVIDER "

#Region " GETTERS PER I PROVIDER "
    ''' <summary>
    ''' Restituisce l'elenco dei provider installati sulla macchina
    ''' </summary>
    Public Shared Function GetInstalledProviders() As List(Of ProviderInfo)
        ' The factory table is read once per process, because this Static lives in a Shared
        ' method. Providers registered after the first call are not seen.
        Static ProviderMapping As DataTable = Nothing
        Dim PIList As New List(Of ProviderInfo)
        If ProviderMapping Is Nothing Then
            ProviderMapping = DbProviderFactories.GetFactoryClasses
        End If
        For Each DR As DataRow In ProviderMapping.Rows
            PIList.Add(New ProviderInfo(DR))
        Next
        Return PIList
    End Function

    ''' <summary>
    ''' Restituisce le informazioni sul provider
    ''' </summary>
    ''' <param name="ProviderInvariantName">Nome del provider (invariant)</param>
    Public Shared Function GetInstalledProvider(ProviderInvariantName As String) As ProviderInfo
        Dim PIList As List(Of ProviderInfo) = GetInstalledProviders()
        For Each PI As ProviderInfo In PIList
            ' Invariant names are compared case-insensitively. Nothing is returned when no
            ' registered provider matches.
            If String.Compare(ProviderInvariantName, PI.InvariantName, True) = 0 Then
                Return PI
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Restituisce le informazioni sul provider della macchina
    ''' </summary>
    ''' <param name="Provider">Tipo di provider</param>
    Public Shared Function GetInstalledProvider(Provider As DataProviderEnum) As ProviderInfo
        ' For Custom the shared name is "", which normally matches no registered provider, so
        ' Nothing is returned.
        Return GetInstalledProvider(GetProviderInvariantName(Provider))
    End Function

    ''' <summary>
    ''' Verifica se il provider specificato è correttamente installato
    ''' </summary>
    ''' <param name="ProviderInvariantName">Nome del provider</param>
    ''' <remarks>Utile per impedire che il funzionamento di una libreria sia compromesso dalla mancata installazione di un provider</remarks>
    Public Function IsProviderInstalled(ProviderInvariantName As String) As Boolean
        ' A Nothing argument throws here, because ToUpper is called on it.
        ProviderInvariantName = ProviderInvariantName.ToUpper
        For Each PI As ProviderInfo In GetInstalledProviders()
            If PI.InvariantName.ToUpper = ProviderInvariantName Then Return True
        Next
        Return False
    End Function

    Public Function DbProviderFactory() As DbProviderFactory
        Return System.Data.Common.DbProviderFactories.GetFactory(Me.GetProviderInvariantName)
    End Function

    ''' <summary>
    ''' Instance counterpart of the shared GetProviderInvariantName. Only this one can resolve
    ''' Custom, through GetCustomProviderInvariantName.
    ''' </summary>
    Public Function GetProviderInvariantName() As String
        Dim S As String

        Select Case Me.DataProvider
            Case DataProviderEnum.MSOracle
                S = "System.Data.OracleClient"
            Case DataProviderEnum.MySQL
                S = "MySql.Data.MySqlClient"
            Case DataProviderEnum.ODBC
                S = "System.Data.Odbc"
            Case DataProviderEnum.OLEDB
                S = "System.Data.OleDb"
            Case DataProviderEnum.SQLite
                S = "System.Data.SQLite"
            Case DataProviderEnum.SQLServer
                S = "System.Data.SqlClient"
            Case DataProviderEnum.SQLServerCE
                ' The name carries the ".3.5" suffix. GetDataProvider matches both this form
                ' and the one without it.
                S = "System.Data.SqlServerCe.3.5"
            Case DataProviderEnum.SunOracle
                S = "Oracle.DataAccess.Client"
            Case DataProviderEnum.Custom
                Dim PINEA As New ProviderInvariantNameEventArgs
                RaiseEvent GetCustomProviderInvariantName(Me, PINEA)
                If PINEA.ProviderInvariantName Is Nothing OrElse PINEA.ProviderInvariantName = "" Then
                    Throw New ArgumentNullException("ProviderInvariantName", "Custom connection type must provide ProviderInvariantName with GetCustomProviderInvariantName event")
                End If
                S = PINEA.ProviderInvariantName
            Case Else
                Throw New ArgumentOutOfRangeException("DataProvider", "Value " & Me.DataProvider.ToString & " not valid")
        End Select
        Return S
    End Function

    ''' <summary>
    ''' Ottiene il nome del provider
    ''' </summary>
    ''' <param name="Provider">Tipo di provider</param>
    ''' <remarks>Se si verifica un errore GET-PROVIDER, provare a invocare questo metodo con reflector per verificare che il provider sia correttamente installato</remarks>
    Public Shared Function GetProviderInvariantName(Provider As DataProviderEnum) As String
        Dim S As String

        Select Case Provider
            Case DataProviderEnum.MSOracle
                S = "System.Data.OracleClient"
            Case DataProviderEnum.MySQL
                S = "MySql.Data.MySqlClient"
            Case DataProviderEnum.ODBC
                S = "System.Data.Odbc"
            Case DataProviderEnum.OLEDB
                S = "System.Data.OleDb"
            Case DataProviderEnum.SQLite
                S = "System.Data.SQLite"
            Case DataProviderEnum.SQLServer
                S = "System.Data.SqlClient"
            Case DataProviderEnum.SQLServerCE
                S = "System.Data.SqlServerCe.3.5"
            Case DataProviderEnum.SunOracle
                S = "Oracle.DataAccess.Client"
            Case DataProviderEnum.Custom
                ' The shared version cannot raise the instance event, so Custom gets an empty
                ' name instead of an exception.
                S = ""
            Case Else
                Throw New ArgumentOutOfRangeException("DataProvider", "Value " & Provider.ToString & " not valid")
        End Select
        Return S
    End Function

    ''' <summary>
    ''' Ricava il data-provider (tipo) dalla invariant provider name
    ''' </summary>
    Public Shared Function GetDataProvider(ProviderInvariantName As String) As DataProviderEnum
        ' Matching is case-insensitive and accepts several informal aliases. Unknown names map
        ' to Custom instead of throwing, while a Nothing argument throws
        ' NullReferenceException.
        Select Case ProviderInvariantName.ToUpper
            Case "SYSTEM.DATA.ORACLECLIENT", "ORACLE", "ORACLECLIENT"
                Return DataProviderEnum.MSOracle
            Case "MYSQL.DATA.MYSQLCLIENT", "MYSQL", "MYSQLCLIENT", "MY SQL"
                Return DataProviderEnum.MySQL
            Case "SYSTEM.DATA.ODBC", "ODBC"
                Return DataProviderEnum.ODBC
            Case "SYSTEM.DATA.OLEDB", "OLEDB", "OLE DB"
                Return DataProviderEnum.OLEDB
            Case "SYSTEM.DATA.SQLITE", "SQLITE"
                Return DataProviderEnum.SQLite
            Case "SYSTEM.DATA.SQLCLIENT", "SQL", "SQLSERVER", "SQL SERVER", "SQLCLIENT", "MSSQL"
                Return DataProviderEnum.SQLServer
            Case "SYSTEM.DATA.SQLSERVERCE", "SYSTEM.DATA.SQLSERVERCE.3.5", "SQLCE", "SQL CE", "SQLSERVERCE", "SQLSERVER CE"
                Return DataProviderEnum.SQLServerCE
            Case "ORACLE.DATAACCESS.CLIENT", "ORACLENATIVE", "ORACLE NATIVE", "SUNORACLE", "SUN ORACLE"
                Return DataProviderEnum.SunOracle
            Case Else
                Return DataProviderEnum.Custom
        End Select
    End Function
#End Region

#End Region

#Region " MINIMO UTILIZZO: Create/Close/CloseAndDispose connessione "
    ''' <summary>
    ''' Crea la connessione per il provider impostato e la apre
    ''' </summary>
    ''' <returns>La connessione creata</returns>
    ''' <remarks>La connessione viene comunque salvata per la chiusura con .CloseConnection</remarks>
    Public Overloads Function CreateConnection() As IDbConnection
        Return Me.CreateConnection(True)
    End Function

    ''' <summary>
    ''' Resolution order is: the CreateCustomDataConnection handler, then the registered
    ''' DbProviderFactory when the provider is installed, then the built-in per-provider
    ''' creators. The first step that yields a connection wins.
    ''' </summary>
    Public Overloads Function CreateConnection(ByVal OpenConnection As Boolean) As IDbConnection
        Dim DCE As New DataConnectionCreationEventArgs
        'Provider custom: si chiama l'evento e, se ritorna un oggetto, si considera creata la connessione
        RaiseEvent CreateCustomDataConnection(Me, DCE)

        If DCE.Connection IsNot Nothing Then
            Me.pConnection = DCE.Connection
        Else
            ' For Custom, GetProviderInvariantName raises GetCustomProviderInvariantName and
            ' throws ArgumentNullException when no handler supplies a name. So a Custom
            ' provider with no connection handler and no name handler fails here.
            If IsProviderInstalled(GetProviderInvariantName) Then
                pConnection = DbProviderFactory.CreateConnection
                If pConnection IsNot Nothing Then
                    pConnection.ConnectionString = pConnectionString
                End If
            End If

            ' pConnection is not cleared before this point. When neither the event nor the
            ' factory produces a connection, an object left over from an earlier
            ' CreateConnection is kept, and this block is skipped.
            If pConnection Is Nothing Then
                'Dataprovider non custom: va creata la connessione secondo il tipo indicato
                Select Case Me.DataProvider
                    Case DataProviderEnum.MSOracle
                        Me.pConnection = CreateMSOracleConnection(pConnectionString)
                    Case DataProviderEnum.MySQL
                        Me.pConnection = CreateMySQLConnection(pConnectionString)
                    Case DataProviderEnum.ODBC
                        Me.pConnection = CreateODBCConnection(pConnectionString)
                    Case DataProviderEnum.OLEDB
                        Me.pConnection = CreateOleDBConnection(pConnectionString)
                    Case DataProviderEnum.SQLite
                        Me.pConnection = CreateSQLiteConnection(pConnectionString)
                    Case DataProviderEnum.SQLServer
                        Me.pConnection = CreateSQLConnection(pConnectionString)
                    Case DataProviderEnum.SQLServerCE
                        Me.pConnection = CreateSQLServerCEConnection(pConnectionString)
                    Case DataProviderEnum.SunOracle
                        Me.pConnection = CreateSunOracleConnection(pConnectionString)
                    Case Else
                        Throw New Exception("DataProvider non valido o evento CreateCustomDataConnection non gestito")
                End Select
            End If
        End If

        ' Reached only when a custom path returned Nothing. Every built-in creator either
        ' returns an object or throws first.
        If pConnection Is Nothing Then Throw New NullReferenceException("Non è stato possibile creare la connessione al database. Implementare l'evento CreateCustomDataConnection.")

        If OpenConnection Then
            ' QuickFail opens the connection through QuickFailOpenThread so the opening wait
            ' can be bounded. Otherwise Open blocks the caller for the provider's whole
            ' timeout.
            If Me.pUseQuickFail Then
                QuickFailOpen()
            Else
                pConnection.Open()
            End If
        End If
        Return pConnection
    End Function

    ''' <summary>
    ''' Apre velocemente la connessione senza bloccare l'utente
    ''' </summary>
    ''' <param name="Priority">Priorità del thread di apertura (se alta, la connessione viene aperta più velocemente ma ciò potrebbe far diminuire il responso d-side. Se bassa, ciò potrebbe aumentare il time-d-out)</param>
    Protected Sub QuickFailOpen(Optional ByVal Priority As System.Threading.ThreadPriority = Threading.ThreadPriority.Normal)
        ' ConnectionTimeout comes from the connection string. QuickFail needs a positive
        ' bound, so 0 (wait indefinitely for most providers) is rejected before any attempt.
        If pConnection.ConnectionTimeout <= 0 Then Throw New ArgumentException("ConnectionTimeout non impostato! (necessario valore superiore a 0 per usare QuickFail!)")
        Try
            QuickFailOpenThread.OpenConnection(pConnection, Priority)
        Catch ex As Exception
            ' A failed open drops the reference, so the next InitConnection builds a fresh
            ' connection instead of retrying a half-opened one.
            pConnection = Nothing
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Inizializza la connessione al database, chiudendo quella eventualmente riutilizzata
    ''' </summary>
    Public Sub InitConnection()
        DoCrossThreadCheck()
        ' Reuses the connection only while it is Open. Any other state (Closed, Broken,
        ' Connecting) makes it close and rebuild it. Note that CloseConnection commits a
        ' pending transaction before a new connection is created.
        If pConnection Is Nothing OrElse pConnection.State <> ConnectionState.Open Then
            Me.CloseConnection()
            pConnection = Me.CreateConnection()
        End If
    End Sub

    ''' <summary>
    ''' Chiude la connessione se è aperta
    ''' </summary>
    Public Sub CloseConnection()
        ' A pending transaction is committed, not rolled back, when the connection is closed.
        ' Callers that want to discard pending work must call RollBackTransaction first.
        Me.CommitTransaction()
        Me.CloseConnection(Me.pConnection)
    End Sub

    Public Shared Sub CloseConnection(ByVal Connection As IDbConnection)
        If Connection IsNot Nothing AndAlso Connection.State <> ConnectionState.Closed Then
            Connection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Chiude la connessione se è aperta e la dispone
    ''' </summary>
    Public Sub CloseAndDispose()
        Me.CommitTransaction()
        ' Disposes the instance's connection after committing any pending transaction. The
        ' field is cleared on the next line because the shared overload cannot clear it.
        CloseAndDispose(Me.pConnection)
        Me.pConnection = Nothing
    End Sub

    Public Shared Sub CloseAndDispose(ByVal Connection As IDbConnection)
        If Connection IsNot Nothing AndAlso Connection.State <> ConnectionState.Closed Then
            Connection.Close()
        End If
        If Connection IsNot Nothing Then
            Connection.Dispose()
            ' Connection is passed ByVal, so this clears only the local copy. Callers must
            ' drop their own reference.
            Connection = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Order is the CreateCustomDataAdapter handler first, then the built-in adapter for known
    ''' providers. For Custom (and any other value) the factory for the custom invariant name is
    ''' tried before giving up.
    ''' </summary>
    Public Function GetDataAdapter() As IDbDataAdapter
        Dim DACE As New DataAdapterCreationEventArgs
        RaiseEvent CreateCustomDataAdapter(Me, DACE)
        Dim DA As IDbDataAdapter = DACE.DataAdapter

        If DA IsNot Nothing Then
            Return DA
        Else
            Select Case Me.DataProvider
                Case DataProviderEnum.MSOracle
                    Return CType(Me.CreateMSOracleDataAdapter, IDbDataAdapter)
                Case DataProviderEnum.MySQL
                    Return CType(Me.CreateMySQLDataAdapter, IDbDataAdapter)
                Case DataProviderEnum.ODBC
                    Return CType(Me.CreateODBCDataAdapter, IDbDataAdapter)
                Case DataProviderEnum.OLEDB
                    Return CType(Me.CreateOleDBDataAdapter, IDbDataAdapter)
                Case DataProviderEnum.SQLite
                    Return CType(Me.CreateSQLiteDataAdapter, IDbDataAdapter)
                Case DataProviderEnum.SQLServer
                    Return CType(Me.CreateSQLDataAdapter, IDbDataAdapter)
                Case DataProviderEnum.SQLServerCE
                    Return CType(Me.CreateSQLServerCEDataAdapter, IDbDataAdapter)
                Case DataProviderEnum.SunOracle
                    Return CType(Me.CreateSunOracleDataAdapter, IDbDataAdapter)
                Case Else
                    Dim PF As DbProviderFactory = Me.DbProviderFactory
                    If PF IsNot Nothing Then
                        DA = PF.CreateDataAdapter
                        If DA IsNot Nothing Then Return DA
                    End If
                    Throw New Exception("Impossibile creare DataProvider: implementare evento CreateCustomDataAdapter.")
            End Select
        End If
    End Function

    ''' <summary>
    ''' Opens the connection and binds command, connection and transaction before raising the
    ''' event, so a DeriveCustomCommandParameters handler can query the server directly.
    ''' </summary>
    Public Sub DeriveCommandParameters(ByVal Command As IDbCommand)
        Me.InitConnection()
        Dim Args As New IDbCommandEventArgs(Command)
        Command.Connection = Me.Connection
        Command.Transaction = Me.Transaction
        RaiseEvent DeriveCustomCommandParameters(Me, Args)
        ' The transaction is detached again. Execute, GetDataTable and similar calls reattach
        ' the current one through SetTransactionOnCommand.
        Command.Transaction = Nothing

        ' Native derivation runs only when the collection is still empty. Parameters added
        ' before this call, or by the event handler, suppress it entirely.
        If Command.Parameters.Count = 0 Then
            Select Case Me.DataProvider
                Case DataProviderEnum.ODBC
                    DeriveODBCCommandParameters(Command)
                Case DataProviderEnum.OLEDB
                    DeriveOleDBCommandParameters(Command)
                Case DataProviderEnum.SQLServer
                    DeriveSQLCommandParameters(Command)
                Case Else
                    ' Reached also for Custom, SQLite, MySQL, Oracle and SQL Server CE when
                    ' the handler added no parameters.
                    Throw New Exception("DeriveCommandParameters supporta in modo nativo solo ODBC, OleDB e SQLServer. Per altri provider implementare l'evento DeriveCustomCommandParameters.")
            End Select
        End If
    End Sub
#End Region

#Region " GET/CREATE COMMAND/PARAM "
    ''' <summary>
    ''' Crea un nuovo comando
    ''' </summary>
    Public Function CreateCommand() As IDbCommand
        ' Besides building the command, this opens the connection if needed (with the
        ' cross-thread check), applies CommandTimeout and the current transaction, and records
        ' the command as LastCommand.
        InitConnection()
        CreateCommand = pConnection.CreateCommand
        CreateCommand.CommandTimeout = Me.CommandTimeout
        SetTransactionOnCommand(CreateCommand)
        SetLastCommand(CreateCommand)
    End Function

    ''' <summary>
    ''' Crea un comando dello stato specificato
    ''' </summary>
    ''' <param name="CommandText">Testo del comando</param>
    Public Function CreateCommand(CommandText As String) As IDbCommand
        CreateCommand = Me.CreateCommand()
        CreateCommand.CommandText = CommandText
        ' Same object as the one recorded by CreateCommand(). Recording it again refreshes
        ' LastCommandDate now that the text is set.
        SetLastCommand(CreateCommand)
    End Function

    ''' <summary>
    ''' Crea un comando di tipo stored-procedure
    ''' </summary>
    ''' <param name="CommandText">Testo del comando</param>
    ''' <param name="DeriveParameters">Prova a dedurre i parametri della stored-proc</param>
    Public Function CreateCommand(CommandText As String, DeriveParameters As Boolean) As IDbCommand
        CreateCommand = Me.CreateCommand(CommandText)
        ' CommandType is set to StoredProcedure whether or not DeriveParameters is True. The
        ' flag only controls discovery of parameters from the server.
        CreateCommand.CommandType = CommandType.StoredProcedure
        If DeriveParameters Then
            Me.DeriveCommandParameters(CreateCommand)
            ' Every derived parameter, including return-value and output ones, starts as
            ' DBNull. Callers then set only the inputs they need.
            Me.AssignNullToParams(CreateCommand)
        End If
    End Function

    ''' <summary>
    ''' Crea un comando dello stato specificato, aggiungendo poi la lista di parametri.
    ''' </summary>
    ''' <param name="CommandText">Testo del comando</param>
    ''' <param name="Params">Lista dei parametri</param>
    Public Function CreateCommand(CommandText As String, ParamArray Params() As IDbDataParameter) As IDbCommand
        CreateCommand = Me.CreateCommand(CommandText)
        ' A Nothing or empty Params array yields a command with no parameters. The parameters
        ' are added by reference, in array order, which matters to positional providers such
        ' as OleDb and ODBC.
        If Params IsNot Nothing AndAlso Params.Length > 0 Then
            Dim P As IDbDataParameter
            For I As Integer = 0 To Params.Length - 1
                P = Params(I)
                CreateCommand.Parameters.Add(P)
            Next
        End If
    End Function

    ''' <summary>
    ''' Crea un parametro
    ''' </summary>
    ''' <remarks>Il parametro creato non è legato al comando</remarks>
    Public Function CreateParameter(Name As String, Type As DbType, Value As Object) As IDbDataParameter
        ' The throwaway command only supplies a parameter object of the provider's own type.
        ' As side effects the connection is opened and LastCommand is replaced.
        Dim IDBC As IDbCommand = CreateCommand()
        CreateParameter = CreateParameter(IDBC, Name, Type, Value)
        ' Detaching matters: SqlClient refuses to add a parameter that still belongs to
        ' another command's collection, so the returned parameter must be free before it is
        ' passed to CreateCommand(CommandText, Params).
        IDBC.Parameters.Remove(CreateParameter)
    End Function

    ''' <summary>
    ''' Crea un parametro
    ''' </summary>
    ''' <remarks>Il parametro creato non è legato al comando</remarks>
    Public Function CreateParameter(Name As String, Type As DbType, Size As Integer, Value As Object) As IDbDataParameter
        Dim IDBC As IDbCommand = CreateCommand()
        CreateParameter = CreateParameter(IDBC, Name, Type, Size, Value)
        IDBC.Parameters.Remove(CreateParameter)
    End Function

    ''' <summary>
    ''' Crea un parametro
    ''' </summary>
    ''' <remarks>Il parametro creato non è legato al comando</remarks>
    Public Function CreateParameter(Name As String, Type As DbType, Precision As Byte, Scale As Byte, Value As Object) As IDbDataParameter
        Dim IDBC As IDbCommand = CreateCommand()
        CreateParameter = CreateParameter(IDBC, Name, Type, Precision, Scale, Value)
        IDBC.Parameters.Remove(CreateParameter)
    End Function

    ''' <summary>
    ''' Crea il parametro (shared)
    ''' </summary>
    ''' <param name="Command">Comando a cui associare il parametro creato</param>
    ''' <param name="Name">Nome del parametro</param>
    ''' <param name="Type">Tipo di dato</param>
    ''' <param name="Value">Valore corrente/iniziale del parametro</param>
    Public Shared Function CreateParameter(Command As IDbCommand, Name As String, Type As DbType, Value As Object) As IDbDataParameter
        CreateParameter = Command.CreateParameter
        CreateParameter.ParameterName = Name
        CreateParameter.DbType = Type
        ' Nothing is turned into DBNull.Value. Providers such as SqlClient treat a Nothing
        ' value as "not supplied" rather than as SQL NULL.
        If Value IsNot Nothing Then
            CreateParameter.Value = Value
        Else
            CreateParameter.Value = DBNull.Value
        End If
        ' The parameter stays attached to Command. The instance overloads above remove it
        ' again.
        Command.Parameters.Add(CreateParameter)
    End Function

    ''' <summary>
    ''' Crea il parametro (shared)
    ''' </summary>
    ''' <param name="Command">Comando a cui associare il parametro creato</param>
    ''' <param name="Name">Nome del parametro</param>
    ''' <param name="Type">Tipo di dato</param>
    ''' <param name="Size">Dimensione dati</param>
    ''' <param name="Value">Valore corrente/iniziale del parametro</param>
    Public Shared Function CreateParameter(Command As IDbCommand, Name As String, Type As DbType, Size As Integer, Value As Object) As IDbDataParameter
        CreateParameter = CreateParameter(Command, Name, Type, Value)
        CreateParameter.Size = Size
    End Function

    ''' <summary>
    ''' Crea il parametro (shared)
    ''' </summary>
    ''' <param name="Command">Comando a cui associare il parametro creato</param>
    ''' <param name="Name">Nome del parametro</param>
    ''' <param name="Type">Tipo di dato</param>
    ''' <param name="Precision">Precisione</param>
    ''' <param name="Scale">Scala</param>
    ''' <param name="Value">Valore corrente/iniziale del parametro</param>
    Public Shared Function CreateParameter(Command As IDbCommand, Name As String, Type As DbType, Precision As Byte, Scale As Byte, Value As Object) As IDbDataParameter
        CreateParameter = CreateParameter(Command, Name, Type, Value)
        CreateParameter.Precision = Precision
        CreateParameter.Scale = Scale
    End Function

#End Region

#Region " TRANSAZIONI "
    ''' <summary>
    ''' Crea una transazione
    ''' </summary>
    Public Sub CreateTransaction()
        'Committa la transazione in corso e ne crea una nuova
        CommitTransaction()
        InitConnection()
        ' The transaction belongs to this connection. Recreating the connection later
        ' (InitConnection, CloseAndDispose) leaves commands that point at the old transaction.
        pTransaction = pConnection.BeginTransaction
    End Sub

    ''' <summary>
    ''' Crea una transazione con l'isolation level specificato
    ''' </summary>
    ''' <param name="IL">Isolation level</param>
    Public Sub CreateTransaction(ByVal IL As IsolationLevel)
        'Committa la transazione in corso e ne crea una nuova
        CommitTransaction()
        InitConnection()
        pTransaction = pConnection.BeginTransaction(IL)
    End Sub

    ''' <summary>
    ''' Committa la transazione in corso
    ''' </summary>
    ''' <returns>True se la Transazione esiste ed è stata committata. False se non esisteva una Transazione</returns>
    Public Function CommitTransaction() As Boolean
        If pTransaction IsNot Nothing Then
            ' If Commit throws, the exception propagates, but the transaction is still
            ' disposed and its reference cleared.
            Try
                pTransaction.Commit()
            Finally
                Dim T As IDbTransaction = pTransaction
                pTransaction = Nothing
                T.Dispose()
            End Try
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Esegue il rollback della transazione in corso
    ''' </summary>
    ''' <returns>True se è stata eseguita una Transazione, altrimenti False</returns>
    Public Function RollBackTransaction() As Boolean
        If pTransaction IsNot Nothing Then
            ' Errors from Rollback or Dispose are swallowed. The reference is always cleared
            ' and True is returned whenever a transaction existed, even if the rollback itself
            ' failed.
            Try
                pTransaction.Rollback()
                pTransaction.Dispose()
            Catch ex As Exception
            Finally
                pTransaction = Nothing
            End Try
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Transazione in uso
    ''' </summary>
    Public ReadOnly Property Transaction() As IDbTransaction
        Get
            Return pTransaction
        End Get
    End Property

    Protected Sub SetTransactionOnCommand(Cmd As IDbCommand)
        ' Assigns even when pTransaction is Nothing. This also removes a transaction left on a
        ' reused command from an earlier unit of work.
        Cmd.Transaction = pTransaction
    End Sub
#End Region

#Region " DATA ADAPTER "
    ''' <summary>
    ''' Applica le impostazioni standard sul TableAdapater (connessione, timeout, transazione) con la Facade corrente
    ''' </summary>
    ''' <param name="TableAdapter">TableAdapater da comandare</param>
    Public Sub PrepareTableAdapter(ByVal TableAdapter As Object)
        ' InitConnection runs first so TableAdapterHelper receives an open connection and the
        ' transaction current at this moment.
        Me.InitConnection()
        TableAdapterHelper.SetTableAdapter(TableAdapter, Me.pConnection, Me.pTransaction, Me.CommandTimeout)
    End Sub

    ''' <summary>
    ''' Applica le impostazioni standard sul TableAdapaterManager (connessione, timeout, transazione) con la Facade corrente
    ''' </summary>
    ''' <param name="TableAdapterManager">TableAdapaterManager da comandare</param>
    Public Sub PrepareTableAdapterManager(ByVal TableAdapterManager As Object, Optional ByVal InstantiateTableAdpaters As Boolean = True, Optional ClearBeforeFill As TriState = TriState.UseDefault)
        Me.InitConnection()
        TableAdapterHelper.SetTableAdapterManager(TableAdapterManager, Me.pConnection, Me.pTransaction, InstantiateTableAdpaters, ClearBeforeFill, Me.CommandTimeout)
    End Sub
#End Region

#Region " OTHERS "
    Public Function GetParamName(Name As String) As String
        Dim PNEA As New ParamNameCreationEventArgs(Name)
        RaiseEvent CreateCustomParamName(Me, PNEA)
        ' An empty or Nothing name from the handler falls back to the "@" prefix. Example:
        ' "Id" becomes "@Id".
        If Not [String].IsNullOrEmpty(PNEA.ParamName) Then
            Return PNEA.ParamName
        Else
            Return "@" & Name
        End If
    End Function

    ''' <summary>
    ''' Whitespace-only text counts as empty, but non-empty text is returned untrimmed. Example:
    ''' "  abc " is returned with its spaces.
    ''' </summary>
    Public Shared Function DBValue(Control As TextBox, Optional ByVal UseDBNull As Boolean = True) As Object
        If Control.Text.Trim <> "" Then
            Return Control.Text
        Else
            Return IIf(UseDBNull, DBNull.Value, Nothing)
        End If
    End Function

    Public Shared Function DBValue(Control As DateTimePicker, NullValue As Date, Optional ByVal UseDBNull As Boolean = True) As Object
        ' Equality includes the time part, so NullValue must match the picker's value exactly
        ' to map to DBNull.
        If Control.Value <> NullValue Then
            Return Control.Value
        Else
            Return IIf(UseDBNull, DBNull.Value, Nothing)
        End If
    End Function

    Public Shared Function DBValue(Control As ComboBox, UseTag As Boolean, Optional ByVal UseDBNull As Boolean = True) As Object
        If UseTag Then
            If Control.Tag IsNot Nothing Then
                ' With UseTag the Tag is returned whatever the selection. Otherwise the
                ' selected item object itself is returned, not an ID extracted from it.
                Return Control.Tag
            Else
                Return IIf(UseDBNull, DBNull.Value, Nothing)
            End If
        Else
            If Control.SelectedIndex >= 0 Then
                Return Control.SelectedItem
            Else
                Return IIf(UseDBNull, DBNull.Value, Nothing)
            End If
        End If
    End Function

    Public Shared Function DBValue(Control As ListBox, UseTag As Boolean, Optional ByVal UseDBNull As Boolean = True) As Object
        If UseTag Then
            If Control.Tag IsNot Nothing Then
                Return Control.Tag
            Else
                Return IIf(UseDBNull, DBNull.Value, Nothing)
            End If
        Else
            If Control.SelectedIndex >= 0 Then
                Return Control.SelectedItem
            Else
                Return IIf(UseDBNull, DBNull.Value, Nothing)
            End If
        End If
    End Function
#End Region

#Region " EXECUTE COMMANDS QUEUE "
    ''' <summary>
    ''' Allinea il database con la coda di comandi fornita
    ''' </summary>
    ''' <returns>Numero di comandi eseguiti con successo</returns>
    Public Function ExecuteCommandsQueue(CommandsQueue As CommandsQueue) As Integer
        Return Me.ExecuteCommandsQueue(CommandsQueue, False)
    End Function

    ''' <summary>
    ''' Allinea il database con la coda di comandi fornita
    ''' </summary>
    ''' <param name="CommandsQueue">Lista di comandi da eseguire</param>
    ''' <param name="AllOrNone">True = le operazioni vanno eseguite tutte andate a buon fine. La lista si svuota solo se l'operazione ha avuto successo.</param>
    ''' <returns>Numero di comandi eseguiti con successo</returns>
    ''' <remarks>La lista è svuotata solo in caso di successo</remarks>
    Public Function ExecuteCommandsQueue(CommandsQueue As CommandsQueue, AllOrNone As Boolean) As Integer
        Dim Count As Integer = 0
        Dim OK As Boolean = True
        'Si lavora su una copia del CommandsQueue in modo da svuotarlo automaticamente al termine della procedura, ma solo in caso di successo 
        'o di modalità Not-AllOrNone
        Dim CQCopy As CommandsQueue = CType(CommandsQueue.Clone, CommandsQueue)
        ' CreateTransaction first commits any transaction already open on this instance. That
        ' earlier work is therefore kept even if the queue later rolls back.
        If AllOrNone Then CreateTransaction()

        While CQCopy.Count > 0
            Dim CMD As IDbCommand = CQCopy.Dequeue
            Try
                Me.Execute(CMD)
                Count += 1
            Catch ex As Exception
                OK = False
                ' In AllOrNone mode the first failure stops the loop and
                ' ExecuteCommandException is not raised. Otherwise the event reports each
                ' failure and the loop goes on with the next command.
                If AllOrNone Then Exit While
                RaiseEvent ExecuteCommandException(Me, New ExecuteCommandExceptionEventArgs(CMD, ex))
            Finally
                ' Finally runs on Exit While too, so the failing command is disposed in both
                ' modes.
                CMD.Dispose()
                CMD = Nothing
            End Try
        End While

        'Se il comando AllOrNone, vengono abortite tutte le operazioni in caso di errori.
        'Se il comando è Not-AllOrNone, vengono eseguite tutte le operazioni possibili. Alla fine, in ogni caso, i comandi vengono rimossi dalla coda.
        If AllOrNone Then
            If OK Then
                'Tutte le operazioni sono andate a buon fine
                Me.CommitTransaction()
                CommandsQueue.Clear()
            Else
                'Errore in almeno una delle operazioni: tutto va abortito
                Me.RollBackTransaction()
                ' The rollback undid the successful commands as well, so none count. Example:
                ' five commands with the third failing return 0 and the caller's queue keeps
                ' all five.
                Count = 0
            End If
        Else
            ' Without AllOrNone the queue is emptied even when some commands failed. Example:
            ' five commands with the third failing return 4. The failed one is known only
            ' through ExecuteCommandException.
            CommandsQueue.Clear()
        End If

        Return Count
    End Function
#End Region

#Region " PROPRIETA E FUNZIONI PER GESTIRE L'OGGETTO CON LE THREAD-POOL "
    ''' <summary>
    ''' Nome descrittivo della classe
    ''' </summary>
    Public Property Name() As String
        Get
            Return pName
        End Get
        Set(ByVal Value As String)
            pName = Value
        End Set
    End Property

    ''' <summary>
    ''' Elenco dei comandi
    ''' </summary>
    Public ReadOnly Property Commands() As Dictionary(Of String, IDbCommand)
        Get
            Return Me.pCommands
        End Get
    End Property

    ''' <summary>
    ''' QuickFail abilitata
    ''' </summary>
    Public Property UseQuickFail() As Boolean
        Get
            Return pUseQuickFail
        End Get
        Set(ByVal Value As Boolean)
            pUseQuickFail = Value
        End Set
    End Property

    ''' <summary>
    ''' Connessione in uso
    ''' </summary>
    Public ReadOnly Property Connection() As IDbConnection
        Get
            Return pConnection
        End Get
    End Property

    ''' <summary>
    ''' Stringa di connessione attuale
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            ' Lock object for ConnectionString reads and writes. Other members use
            ' pConnectionString without it.
            SyncLock Me.pSyncronizer
                Return pConnectionString
            End SyncLock
        End Get
        Set(ByVal Value As String)
            SyncLock Me.pSyncronizer
                Me.pConnectionString = Value
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Ultimo comando eseguito
    ''' </summary>
    Public ReadOnly Property LastCommand() As IDbCommand
        Get
            Return pLastCommand
        End Get
    End Property

    ''' <summary>
    ''' Ultimo comando eseguito in formato stringa
    ''' </summary>
    Public ReadOnly Property LastCommandDescr() As String
        Get
            If Me.pLastCommand IsNot Nothing Then
                ' The date shown is when SetLastCommand ran, which for CreateCommand is the
                ' creation time, not the execution time.
                Return DataMaster.CommandToString(pLastCommand) & vbNewLine & _
                                 "DATA/ORA ESECUZIONE: " & Me.LastCommandDate.ToString("dd/MM/yyyy HH.mm.ss")
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    '''Data-ora dell'esecuzione dell'ultimo comando
    ''' </summary>
    Public ReadOnly Property LastCommandDate() As DateTime
        Get
            Return pLastCommandDate
        End Get
    End Property

    Private Sub SetLastCommand(ByVal CMD As IDbCommand)
        Me.pLastCommand = CMD
        ' Local time from Now, not UTC.
        Me.pLastCommandDate = Now()
    End Sub
#End Region

#Region "EXECUTE / GETDATATABLE / GETDATAROW / SETDATAROW"
    ''' <summary>
    ''' Restituisce lo schema della tabella specificata tramite il nome
    ''' </summary>
    ''' <param name="TableName">Nome della tabella</param>
    Public Function GetTableSchema(TableName As String) As DataTable
        Dim Adapter As IDbDataAdapter = Me.GetDataAdapter()
        Dim DS As New DataSet
        Dim Command As IDbCommand = Nothing
        Me.InitConnection()
        Try
            ' TableName is inserted verbatim into the SQL text. Names that need quoting must
            ' arrive already quoted for the target engine.
            Command = Me.CreateCommand("SELECT * FROM " & TableName)
            Command.Connection = pConnection
            Command.CommandTimeout = Me.CommandTimeout
            Me.SetTransactionOnCommand(Command)
            Adapter.SelectCommand = Command
            Me.SetLastCommand(Command)
            ' SchemaType.Source reads column metadata (types, keys, lengths) without fetching
            ' rows.
            Adapter.FillSchema(DS, SchemaType.Source)
            Return DS.Tables(0)
        Catch ex As Exception
            Throw New DatamasterExecException(Me, Command, "Errore GetTableSchema", ex)
        Finally
            If Command IsNot Nothing Then Command.Dispose()
            Command = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Recupera un DataTable eseguendo un comando
    ''' </summary>
    ''' <param name="Command">Comando dal quale ricavare il datagrid</param>
    Public Function GetDataTable(Command As String) As DataTable
        Using IDBC As IDbCommand = Me.CreateCommand(Command)
            Return Me.GetDataTable(IDBC)
        End Using
    End Function

    ''' <summary>
    ''' Recupera un DataTable eseguendo un comando con determinati parametri
    ''' </summary>
    ''' <param name="Command">Comando dal quale ricavare il datagrid</param>
    ''' <param name="Params">Lista dei parametri da utilizzare</param>
    Public Function GetDataTable(Command As String, ParamArray Params As IDbDataParameter()) As DataTable
        Using IDBC As IDbCommand = Me.CreateCommand(Command, Params)
            Return Me.GetDataTable(IDBC)
        End Using
    End Function

    ''' <summary>
    ''' Recupera un DataTable eseguendo un comando ai fini della restituzione di un resultset
    ''' </summary>
    ''' <param name="Command">Comando dal quale ricavare il datagrid</param>
    Public Function GetDataTable(Command As IDbCommand) As DataTable
        ' The adapter is obtained before the connection is prepared. Rebinding connection,
        ' timeout and transaction below also covers commands built outside this class.
        Dim Adapter As IDbDataAdapter = Me.GetDataAdapter()
        Dim DS As New DataSet()
        Me.InitConnection()
        Try
            Command.Connection = pConnection
            Command.CommandTimeout = Me.CommandTimeout
            Me.SetTransactionOnCommand(Command)
            Adapter.SelectCommand = Command
            Me.SetLastCommand(Command)
            Adapter.Fill(DS)
            ' Only the first result set is returned. A command that yields no result set makes
            ' Tables(0) throw, and that error is wrapped in DatamasterExecException.
            Return DS.Tables(0)
        Catch ex As Exception
            Throw New DatamasterExecException(Me, Command, "Errore GetDataTable", ex)
        End Try
    End Function

    ''' <summary>
    ''' Restituisce un subset del datatable selezionato
    ''' </summary>
    ''' <param name="DT">DataTable di riferimento</param>
    ''' <param name="FilterExpression">Espressione di filtro.</param>
    ''' <exception cref="DataException">I parametri specificati non sono validi</exception>
    Public Shared Function GetDataTable(DT As DataTable, FilterExpression As String) As DataTable
        ' The copy keeps only column names and types: no keys, constraints, defaults or
        ' expressions. Copied rows are in the Added state. An empty filter selects every row.
        Dim SDT As New DataTable
        Dim DRArray As DataRow() = DT.Select(FilterExpression)

        For Each C As DataColumn In DT.Columns
            SDT.Columns.Add(C.ColumnName, C.DataType)
        Next

        For Each DR As DataRow In DRArray
            SDT.Rows.Add(DR.ItemArray)
        Next
        Return SDT
    End Function

    ''' <summary>
    ''' Restituisce un subset del datatable selezionato
    ''' </summary>
    ''' <param name="DT">DataTable di riferimento</param>
    ''' <param name="FilterExpression">Espressione di filtro.</param>
    ''' <param name="Sort">Sort da utilizzare</param>
    ''' <exception cref="DataException">I parametri specificati non sono validi</exception>
    Public Shared Function GetDataTable(DT As DataTable, FilterExpression As String, Sort As String) As DataTable
        Dim SDT As New DataTable
        Dim DRArray As DataRow() = DT.Select(FilterExpression, Sort)

        For Each C As DataColumn In DT.Columns
            SDT.Columns.Add(C.ColumnName, C.DataType)
        Next

        For Each DR As DataRow In DRArray
            SDT.Rows.Add(DR.ItemArray)
        Next

        Return SDT
    End Function

    ''' <summary>
    ''' Popola un dataset
    ''' </summary>
    ''' <param name="Command">Comando con la quale popolare il dataset</param>
    ''' <param name="DS">Dataset da riempire</param>
    Public Sub Fill(Command As String, ByVal DS As DataSet)
        Using IDBC As IDbCommand = Me.CreateCommand(Command)
            Fill(IDBC, DS)
        End Using
    End Sub

    ''' <summary>
    ''' Popola un dataset
    ''' </summary>
    ''' <param name="Command">Comando con la quale popolare il dataset</param>
    ''' <param name="DS">Dataset da riempire</param>
    ''' <param name="Params">Lista dei parametri con cui eseguire il comando</param>
    Public Sub Fill(Command As String, ByVal DS As DataSet, ParamArray Params As IDbDataParameter())
        Using IDBC As IDbCommand = Me.CreateCommand(Command, Params)
            Fill(IDBC, DS)
        End Using
    End Sub

    ''' <summary>
    ''' Popola un dataset
    ''' </summary>
    ''' <param name="Command">Comando con la quale popolare il dataset</param>
    ''' <param name="DS">Dataset da riempire</param>
    Public Sub Fill(Command As IDbCommand, ByVal DS As DataSet)
        Dim Adapter As IDbDataAdapter = Me.GetDataAdapter()
        Me.InitConnection()
        Try
            Command.Connection = pConnection
            Command.CommandTimeout = Me.CommandTimeout
            Me.SetTransactionOnCommand(Command)
            Adapter.SelectCommand = Command
            Me.SetLastCommand(Command)
            Adapter.Fill(DS)
        Catch ex As Exception
            Throw New DatamasterExecException(Me, Command, "Errore Fill", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Esegue il comando specificato popolando il datatable (aggiornando)
    ''' </summary>
    ''' <param name="Command">Comando da eseguire</param>
    ''' <param name="DT">DataTable da riempire</param>
    ''' <remarks>Il DT deve essere mappato sull'adapter</remarks>
    Public Sub Fill(ByVal Command As String, ByVal DT As DataTable)
        Using IDBC As IDbCommand = Me.CreateCommand(Command)
            Fill(IDBC, DT)
        End Using
    End Sub

    ''' <summary>
    ''' Esegue il comando specificato popolando il datatable (aggiornando)
    ''' </summary>
    ''' <param name="Command">Comando da eseguire</param>
    ''' <param name="DT">DataTable da riempire</param>
    ''' <param name="Params">Array dei parametri con cui eseguire il comando</param>
    ''' <remarks>Il DT deve essere mappato sull'adapter</remarks>
    Public Sub Fill(ByVal Command As String, ByVal DT As DataTable, ParamArray Params As IDbDataParameter())
        Using IDBC As IDbCommand = Me.CreateCommand(Command, Params)
            Fill(IDBC, DT)
        End Using
    End Sub

    ''' <summary>
    ''' Esegue il comando specificato popolando il datatable (aggiornando)
    ''' </summary>
    ''' <param name="Command">Comando da eseguire</param>
    ''' <param name="DT">DataTable da riempire</param>
    ''' <remarks>Il DT deve essere mappato sull'adapter</remarks>
    Public Sub Fill(ByVal Command As IDbCommand, ByVal DT As DataTable)
        Try
            ' Filling an existing DataTable is supported only for these three providers. The
            ' adapter from GetDataAdapter and the command must be that provider's concrete
            ' classes, or the casts throw.
            Select Case Me.DataProvider
                Case DataProviderEnum.SQLServer
                    Dim SQLDA As SqlClient.SqlDataAdapter = CType(Me.GetDataAdapter, SqlClient.SqlDataAdapter)
                    Me.InitConnection()
                    Command.Connection = pConnection
                    Command.CommandTimeout = Me.CommandTimeout
                    Me.SetTransactionOnCommand(Command)
                    SQLDA.SelectCommand = CType(Command, SqlClient.SqlCommand)
                    Me.SetLastCommand(Command)
                    SQLDA.Fill(DT)
                Case DataProviderEnum.OLEDB
                    Dim OLEDBDA As OleDb.OleDbDataAdapter = CType(Me.GetDataAdapter, OleDb.OleDbDataAdapter)
                    Me.InitConnection()
                    Command.Connection = pConnection
                    Command.CommandTimeout = Me.CommandTimeout
                    Me.SetTransactionOnCommand(Command)
                    OLEDBDA.SelectCommand = CType(Command, OleDb.OleDbCommand)
                    Me.SetLastCommand(Command)
                    OLEDBDA.Fill(DT)
                Case DataProviderEnum.ODBC
                    Dim ODBCDA As Odbc.OdbcDataAdapter = CType(Me.GetDataAdapter, Odbc.OdbcDataAdapter)
                    Me.InitConnection()
                    Command.Connection = pConnection
                    Command.CommandTimeout = Me.CommandTimeout
                    Me.SetTransactionOnCommand(Command)
                    ODBCDA.SelectCommand = CType(Command, Odbc.OdbcCommand)
                    Me.SetLastCommand(Command)
                    ODBCDA.Fill(DT)
                Case Else
                    ' Thrown inside the Try, so callers receive it wrapped in
                    ' DatamasterExecException.
                    Throw New DataException("Non è possibile chiamare DataMaster.Fill di un DataTable per tipi differenti da SQLServer, OleDB o ODBC")
            End Select
        Catch ex As Exception
            Throw New DatamasterExecException(Me, Command, "Errore Fill", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Recupera la prima riga (e unica) di un DataTable ad una ad una
    ''' </summary>
    ''' <param name="Command">Comando dal quale ricavare la riga</param>
    Public Function GetDataRow(Command As String) As DataRow
        Dim DT As DataTable = Me.GetDataTable(Command)
        ' Only the first row is returned, and it still belongs to a DataTable that is
        ' otherwise discarded. No rows gives Nothing.
        If DT.Rows.Count > 0 Then Return DT.Rows(0)

        Return Nothing
    End Function

    ''' <summary>
    ''' Recupera la prima riga (e unica) di un DataTable ad una ad una
    ''' </summary>
    ''' <param name="Command">Comando dal quale ricavare la riga</param>
    ''' <param name="Params">Parametri del comando</param>
    Public Function GetDataRow(Command As String, ParamArray Params As IDbDataParameter()) As DataRow
        Dim DT As DataTable = Me.GetDataTable(Command, Params)
        If DT.Rows.Count > 0 Then Return DT.Rows(0)

        Return Nothing
    End Function

    ''' <summary>
    ''' Recupera la prima riga (e unica) di un DataTable ad una ad una
    ''' </summary>
    ''' <param name="Command">Comando dal quale ricavare la riga</param>
    Public Function GetDataRow(Command As IDbCommand) As DataRow
        ' Connection and timeout are set here and again inside GetDataTable. The transaction
        ' is applied only there.
        InitConnection()
        Command.Connection = pConnection
        Command.CommandTimeout = Me.CommandTimeout

        Dim DT As DataTable = Me.GetDataTable(Command)
        If DT.Rows.Count > 0 Then Return DT.Rows(0)

        Return Nothing
    End Function

    ''' <summary>
    ''' Recupera la prima riga del datatable che soddisfa le condizioni di filtro specificato
    ''' </summary>
    ''' <param name="DT">DataTable da selezionare</param>
    ''' <param name="FilterExpression">Espressione di filtro</param>
    ''' <exception cref="DataException">I parametri selezionati non sono validi</exception>
    Public Shared Function GetDataRow(DT As DataTable, FilterExpression As String) As DataRow
        Dim DRArray As DataRow() = DT.Select(FilterExpression)
        If DRArray.Length > 0 Then Return DRArray(0)

        Return Nothing
    End Function

    ''' <summary>
    ''' Recupera la prima riga del datatable che soddisfa le condizioni di filtro specificato
    ''' </summary>
    ''' <param name="DT">DataTable da selezionare</param>
    ''' <param name="FilterExpression">Espressione di filtro</param>
    ''' <param name="Sort">Sort richiesto</param>
    ''' <exception cref="DataException">I parametri selezionati non sono validi</exception>
    Public Shared Function GetDataRow(DT As DataTable, FilterExpression As String, Sort As String) As DataRow
        Dim DRArray As DataRow() = DT.Select(FilterExpression, Sort)
        If DRArray.Length > 0 Then Return DRArray(0)

        Return Nothing
    End Function

    ''' <summary>
    ''' Recupera il valore di una particolare colonna da un datatable
    ''' </summary>
    ''' <param name="DT">DataTable</param>
    ''' <param name="FilterExpression">Espressione di filtro</param>
    ''' <param name="Sort">Sort</param>
    ''' <param name="ColumnName">Colonna da cui leggere il valore</param>
    ''' <param name="DefaultValue">Valore restituito se non è possibile ricavare il valore</param>
    Public Shared Function GetDataValue(DT As DataTable, FilterExpression As String, Sort As String, ColumnName As String, DefaultValue As Object) As Object
        Dim DR As DataRow
        ' Nothing or an empty Sort uses the unsorted Select, so "first" is then table order.
        If Sort Is Nothing OrElse Sort = "" Then
            DR = GetDataRow(DT, FilterExpression)
        Else
            DR = GetDataRow(DT, FilterExpression, Sort)
        End If

        If DR IsNot Nothing Then
            ' A missing column, a NULL value and no matching row all yield DefaultValue, so
            ' callers cannot tell them apart.
            If DR.Table.Columns.Contains(ColumnName) Then
                If Not DR.IsNull(ColumnName) Then
                    Return DR.Item(ColumnName)
                Else
                    Return DefaultValue
                End If
            Else
                Return DefaultValue
            End If
        Else
            Return DefaultValue
        End If
    End Function

    Public Function GetDataReader(Command As String) As IDataReader
        ' The command built here is never disposed by this class. The caller must close the
        ' reader, which keeps the shared connection busy until then.
        Return GetDataReader(CreateCommand(Command))
    End Function

    Public Function GetDataReader(Command As String, ParamArray Params As IDbDataParameter()) As IDataReader
        Return GetDataReader(CreateCommand(Command, Params))
    End Function

    Public Function GetDataReader(Command As IDbCommand) As IDataReader
        InitConnection()
        Try
            Command.Connection = pConnection
            Command.CommandTimeout = Me.CommandTimeout
            Me.SetTransactionOnCommand(Command)
            Me.SetLastCommand(Command)
            ' While this reader is open, providers without multiple active result sets reject
            ' other commands on the same connection, including those issued by this class.
            Return Command.ExecuteReader
        Catch ex As Exception
            Throw New DatamasterExecException(Me, Command, "Errore GetDataReader", ex)
        End Try
    End Function

    ''' <summary>
    ''' DbConnection is abstract, so IsSubclassOf is true for any concrete provider connection
    ''' derived from it.
    ''' </summary>
    Public ReadOnly Property DbConnection As DbConnection
        Get
            ' Reading this property opens the connection as a side effect.
            Me.InitConnection()
            If pConnection.GetType.IsSubclassOf(GetType(DbConnection)) Then
                Return CType(pConnection, DbConnection)
            Else
                ' CloseConnection also commits any pending transaction before this exception
                ' is raised.
                Me.CloseConnection()
                Throw New ArgumentException("La connessione in uso non deriva da DbConnection!")
            End If
        End Get
    End Property

    Public Function GetSchema() As DataTable
        Me.InitConnection()
        ' Opens the connection first. Through DbConnection the schema call needs a
        ' DbConnection-derived connection.
        Return Me.DbConnection.GetSchema
    End Function
    Public Function GetSchema(CollectionName As String) As DataTable
        Me.InitConnection()
        Return Me.DbConnection.GetSchema(CollectionName)
    End Function
    Public Function GetSchema(CollectionName As String, ParamArray RestistrcionValues As String()) As DataTable
        Me.InitConnection()
        Return Me.DbConnection.GetSchema(CollectionName, RestistrcionValues)
    End Function

    ''' <summary>
    ''' Verifica se la tabella specificata esiste
    ''' </summary>
    ''' <param name="Name">Nome della tabella</param>
    Public Function TableExists(Name As String) As Boolean
        ' Relies on the provider exposing a "TABLES" collection with a TABLE_NAME column, and
        ' the match is exact. Single quotes are doubled for the filter, so O'Brien becomes
        ' 'O''Brien'.
        Return GetSchema("TABLES").Select("TABLE_NAME = '" & Name.Replace("'", "''") & "'").Length > 0
    End Function

    ''' <summary>
    ''' Ritorna TRUE se il comando restituisce almeno una riga
    ''' </summary>
    ''' <param name="Command">Comando da valutare</param>
    Public Function HasRows(Command As String) As Boolean
        Using IDBC As IDbCommand = Me.CreateCommand(Command)
            Return Me.HasRows(IDBC)
        End Using
    End Function

    ''' <summary>
    ''' Ritorna TRUE se il comando restituisce almeno una riga
    ''' </summary>
    ''' <param name="Command">Comando da valutare</param>
    ''' <param name="Params">Lista dei parametri</param>
    Public Function HasRows(Command As String, ParamArray Params As IDbDataParameter()) As Boolean
        Using IDBC As IDbCommand = Me.CreateCommand(Command, Params)
            Return Me.HasRows(IDBC)
        End Using
    End Function

    ''' <summary>
    ''' Ritorna TRUE se il comando restituisce almeno una riga
    ''' </summary>
    ''' <param name="Command">Comando da valutare</param>
    Public Function HasRows(Command As IDbCommand) As Boolean
        Dim DR As IDataReader = Nothing
        Try
            DR = Me.GetDataReader(Command)
            ' Read fetches at most the first row. True means the command produced one or more
            ' rows.
            Return DR.Read
        Catch ex As Exception
            Throw New DatamasterExecException(Me, Command, "HasRows", ex)
        Finally
            ' Only the reader is closed. The command stays with its owner: the string
            ' overloads dispose it through Using.
            If DR IsNot Nothing AndAlso Not DR.IsClosed Then
                DR.Close()
                DR = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Verifica se nella tabella elaborata esistono righe che soddisfano il criterio specificato.
    ''' </summary>
    ''' <param name="DT">DataTable su cui effettuare il controllo</param>
    ''' <param name="FilterExpression">Criterio di ricerca</param>
    Public Shared Function HasRows(DT As DataTable, FilterExpression As String) As Boolean
        Return GetDataRow(DT, FilterExpression) IsNot Nothing
    End Function

    ''' <summary>
    ''' Effettua una insert/update/delete
    ''' </summary>
    ''' <param name="Command">Istruzione da eseguire</param>
    ''' <returns>Numero di nuove righe create</returns>
    Public Function Execute(Command As String) As Integer
        Using IDBC As IDbCommand = Me.CreateCommand(Command)
            Return Me.Execute(IDBC)
        End Using
    End Function

    ''' <summary>
    ''' Effettua una insert/update/delete
    ''' </summary>
    ''' <param name="Command">Istruzione da eseguire</param>
    ''' <param name="Params">Lista dei parametri</param>
    ''' <returns>Numero di nuove righe create</returns>
    Public Function Execute(Command As String, ParamArray Params As IDbDataParameter()) As Integer
        Using IDBC As IDbCommand = Me.CreateCommand(Command, Params)
            Return Me.Execute(IDBC)
        End Using
    End Function

    ''' <summary>
    ''' Effettua una insert/update/delete
    ''' </summary>
    ''' <param name="Command">Istruzione da eseguire</param>
    ''' <returns>Numero di nuove righe create</returns>
    Public Function Execute(Command As IDbCommand) As Integer
        Me.InitConnection()
        Try
            Command.CommandTimeout = Me.CommandTimeout
            Command.Connection = pConnection
            Me.SetTransactionOnCommand(Command)
            Me.SetLastCommand(Command)
            ' ExecuteNonQuery returns the rows affected by insert, update or delete, and -1
            ' for statements that affect no rows, such as a SELECT.
            Return Command.ExecuteNonQuery
        Catch ex As Exception
            Throw New DatamasterExecException(Me, Command, "Errore Execute", ex)
        End Try
    End Function

    ''' <summary>
    ''' Restituisce il risultato della query (eseguite tramite ExecuteScalar)
    ''' </summary>
    ''' <param name="Command">Comando da eseguire</param>
    Public Function ExecuteScalar(Command As String) As Object
        Using IDBC As IDbCommand = Me.CreateCommand(Command)
            Return Me.ExecuteScalar(IDBC)
        End Using
    End Function

    ''' <summary>
    ''' Restituisce il risultato della query (eseguite tramite ExecuteScalar)
    ''' </summary>
    ''' <param name="Command">Comando da eseguire</param>
    ''' <param name="Params">Lista dei parametri</param>
    Public Function ExecuteScalar(Command As String, ParamArray Params As IDbDataParameter()) As Object
        Using IDBC As IDbCommand = Me.CreateCommand(Command, Params)
            Return Me.ExecuteScalar(IDBC)
        End Using
    End Function

    ''' <summary>
    ''' Restituisce il risultato della query (eseguite tramite ExecuteScalar). Se il risultato è nullo, viene restituito "DefaultValue"
    ''' </summary>
    ''' <param name="Command">Comando da eseguire</param>
    ''' <param name="DefaultValue">Valore restituito in caso il valore estratatto sia nullo</param>
    Public Function ExecuteScalar(Command As String, DefaultValue As Object) As Object
        Dim O As Object = Me.ExecuteScalar(Command)
        ' Both Nothing (no rows) and DBNull (a NULL first column) map to DefaultValue. The
        ' IDbCommand overload further down treats only Nothing that way.
        If O Is Nothing Or O Is DBNull.Value Then Return DefaultValue Else Return O
    End Function

    ''' <summary>
    ''' Restituisce il risultato della query (eseguite tramite ExecuteScalar). Se il risultato è nullo, viene restituito "DefaultValue"
    ''' </summary>
    ''' <param name="Command">Comando da eseguire</param>
    ''' <param name="DefaultValue">Valore restituito in caso il valore estratatto sia nullo</param>
    Public Function ExecuteScalar(Command As String, DefaultValue As Object, ParamArray Params As IDbDataParameter()) As Object
        Dim O As Object = Me.ExecuteScalar(Command, Params)
        If O Is Nothing Or O Is DBNull.Value Then Return DefaultValue Else Return O
    End Function

    ''' <summary>
    ''' Restituisce il risultato della query (eseguite tramite ExecuteScalar)
    ''' </summary>
    ''' <param name="Command">Comando da eseguire</param>
    Public Function ExecuteScalar(Command As IDbCommand) As Object
        Me.InitConnection()
        Try
            Command.CommandTimeout = Me.CommandTimeout
            Command.Connection = pConnection
            Me.SetTransactionOnCommand(Command)
            Me.SetLastCommand(Command)
            ' Returns the first column of the first row, Nothing when there are no rows, and
            ' DBNull.Value when that cell is NULL.
            Return Command.ExecuteScalar
        Catch ex As Exception
            Throw New DatamasterExecException(Me, Command, "Errore ExecuteScalar", ex)
        End Try
    End Function

    ''' <summary>
    ''' Restituisce il risultato della query (eseguite tramite ExecuteScalar). Se il risultato è Nothing, viene restituito "DefaultValue"
    ''' </summary>
    ''' <param name="Command">Comando da eseguire</param>
    ''' <param name="DefaultValue">Valore restituito in caso il valore estratatto sia Nothing</param>
    Public Function ExecuteScalar(Command As IDbCommand, DefaultValue As Object) As Object
        Dim O As Object = Me.ExecuteScalar(Command)
        ' Unlike the string overloads, DBNull.Value passes through unchanged. Only a Nothing
        ' result (no rows) is replaced by DefaultValue.
        If O IsNot Nothing Then Return O Else Return DefaultValue
    End Function
#End Region

#Region " FILLERS (COMBO, TOOLSTRIP+COMBO, LIST) "
    ''' <summary>
    ''' Popola la combo specificata come indicato
    ''' </summary>
    ''' <param name="Command">Comando da eseguire per il retrieve dei dati per la lista</param>
    ''' <param name="Control">Combobox da popolare</param>
    ''' <param name="IDType">Tipo di ID degli item (Int16, Int32, Int64, Integer, Byte o String)</param>
    ''' <param name="ClearBeforeFill">Pulire gli items dal controllo prima dell'inserimento degli item</param>
    ''' <returns>Numero di item inseriti</returns>
    Public Function FillListControl(ByVal Command As String, Control As ComboBox, IDType As Type, Optional ByVal ClearBeforeFill As Boolean = True) As Integer
        Dim DT As DataTable = Me.GetDataTable(Command)
        ' Checked here too so the error names the query. The DataTable overload repeats the
        ' check.
        If DT.Columns.Count < 2 Then Throw New ArgumentException("La query fornita deve ritornare almeno due colonne!", "Command")

        Return FillListControl(DT, Control, IDType, ClearBeforeFill)
    End Function

    ''' <summary>
    ''' Popola la combo specificata come indicato
    ''' </summary>
    ''' <param name="Command">Comando da eseguire per il retrieve dei dati per la lista</param>
    ''' <param name="Control">Listbox da popolare</param>
    ''' <param name="IDType">Tipo di ID degli item (Int16, Int32, Int64, Integer, Byte o String)</param>
    ''' <param name="ClearBeforeFill">Pulire gli items dal controllo prima dell'inserimento degli item</param>
    ''' <returns>Numero di item inseriti</returns>
    Public Function FillListControl(ByVal Command As String, Control As ListBox, IDType As Type, Optional ByVal ClearBeforeFill As Boolean = True) As Integer
        Dim DT As DataTable = Me.GetDataTable(Command)
        If DT.Columns.Count < 2 Then Throw New ArgumentException("La query deve restituire almeno due colonne!", "Command")

        Return FillListControl(DT, Control, IDType, ClearBeforeFill)
    End Function

    ''' <summary>
    ''' Popola la combo specificata come indicato
    ''' </summary>
    ''' <param name="DT">Datatable da cui ricevere i dati. Deve contenere almeno due colonne. La prima è l'ID, la seconda il Text.</param>
    ''' <param name="Control">Combobox da popolare</param>
    ''' <param name="IDType">Tipo di ID degli item (Int16, Int32, Int64, Integer, Byte o String)</param>
    ''' <param name="ClearBeforeFill">Pulire gli items dal controllo prima dell'inserimento degli item</param>
    ''' <returns>Numero di item inseriti</returns>
    Public Shared Function FillListControl(ByVal DT As DataTable, ByVal Control As ComboBox, IDType As Type, Optional ByVal ClearBeforeFill As Boolean = True) As Integer
        Dim Count As Integer = 0
        If DT.Columns.Count < 2 Then Throw New ArgumentException("Il datatable deve contenere almeno due colonne!", "Command")

        If ClearBeforeFill Then Control.Items.Clear()

        ' The first column is the ID and the second the text. Example: a row (7, "Rome") with
        ' IDType Int32 adds IDText(Of Int32)(7, "Rome"). An ID of 3000000000 with IDType Int32
        ' throws OverflowException, and a NULL text throws InvalidCastException.
        For Each DR As DataRow In DT.Rows
            If IDType Is GetType(Int32) Then
                Control.Items.Add(New IDText(Of Int32)(CType(DR.Item(0), Int32), CStr(DR.Item(1))))
            ElseIf IDType Is GetType(Int16) Then
                Control.Items.Add(New IDText(Of Int16)(CType(DR.Item(0), Int16), CStr(DR.Item(1))))
            ElseIf IDType Is GetType(Int64) Then
                Control.Items.Add(New IDText(Of Int64)(CType(DR.Item(0), Int64), CStr(DR.Item(1))))
            ElseIf IDType Is GetType(Integer) Then
                Control.Items.Add(New IDText(Of Integer)(CType(DR.Item(0), Integer), CStr(DR.Item(1))))
            ElseIf IDType Is GetType(Byte) Then
                Control.Items.Add(New IDText(Of Byte)(CType(DR.Item(0), Byte), CStr(DR.Item(1))))
            ElseIf IDType Is GetType(String) Then
                Control.Items.Add(New IDText(Of String)(CType(DR.Item(0), String), CType(DR.Item(1), String)))
            Else
                Throw New ArgumentException("Il tipo di ID specificato (" & IDType.Name & ") non è supportato. Utilizzare Int16, Int32, Int64, Integer, Byte o String", "IDType")
            End If
            ' Counts only items added by this call. Items kept because ClearBeforeFill is
            ' False are not included.
            Count += 1
        Next
        Return Count
    End Function

    ''' <summary>
    ''' Popola la combo specificata come indicato
    ''' </summary>
    ''' <param name="DT">Datatable da cui ricevere i dati.</param>
    ''' <param name="IDFieldName">Datafield dal quale prelevare l'ID da inserire</param>
    ''' <param name="TextFieldName">Datafield dal quale prelevare il Text degli articoli da inserire</param>
    ''' <param name="Control">Combobox da popolare</param>
    ''' <param name="IDType">Tipo di ID degli item (Int16, Int32, Int64, Integer, Byte o String)</param>
    ''' <param name="ClearBeforeFill">Pulire gli items dal controllo prima dell'inserimento degli item</param>
    ''' <returns>Numero di item inseriti</returns>
    Public Shared Function FillListControl(DT As DataTable, IDFieldName As String, TextFieldName As String, Control As ComboBox, IDType As Type, Optional ClearBeforeFill As Boolean = True) As Integer
        Dim Count As Integer = 0
        ' At least two columns are required even though the items are read by name.
        If DT.Columns.Count < 2 Then Throw New ArgumentException("Il datatable deve contenere almeno due colonne!", "Command")

        If ClearBeforeFill Then Control.Items.Clear()

        For Each DR As DataRow In DT.Rows
            If IDType Is GetType(Int32) Then
                Control.Items.Add(New IDText(Of Int32)(CInt(DR.Item(IDFieldName)), CStr(DR.Item(TextFieldName))))
            ElseIf IDType Is GetType(Short) Then
                Control.Items.Add(New IDText(Of Int16)(CShort(DR.Item(IDFieldName)), CStr(DR.Item(TextFieldName))))
            ElseIf IDType Is GetType(Long) Then
                Control.Items.Add(New IDText(Of Int64)(CLng(DR.Item(IDFieldName)), CStr(DR.Item(TextFieldName))))
            ElseIf IDType Is GetType(Integer) Then
                Control.Items.Add(New IDText(Of Integer)(CInt(DR.Item(IDFieldName)), CStr(DR.Item(TextFieldName))))
            ElseIf IDType Is GetType(Byte) Then
                Control.Items.Add(New IDText(Of Byte)(CByte(DR.Item(IDFieldName)), CStr(DR.Item(TextFieldName))))
            ElseIf IDType Is GetType(String) Then
                Control.Items.Add(New IDText(Of String)(CStr(DR.Item(IDFieldName)), CStr(DR.Item(TextFieldName))))
            Else
                Throw New ArgumentException("Il tipo di ID specificato (" & IDType.Name & ") non è supportato. Utilizzare Int16, Int32, Int64, Integer, Byte o String", "IDType")
            End If
            Count += 1
        Next
        Return Count
    End Function

    ''' <summary>
    ''' Popola la combo specificata come indicato
    ''' </summary>
    ''' <param name="DT">Datatable da cui ricevere i dati. Deve contenere almeno due colonne. La prima è l'ID, la seconda il Text.</param>
    ''' <param name="Control">Listbox da popolare</param>
    ''' <param name="IDType">Tipo di ID degli item (Int16, Int32, Int64, Integer, Byte o String)</param>
    ''' <param name="ClearBeforeFill">Pulire gli items dal controllo prima dell'inserimento degli item</param>
    ''' <returns>Numero di item inseriti</returns>
    Public Shared Function FillListControl(ByVal DT As DataTable, ByVal Control As ListBox, IDType As Type, Optional ByVal ClearBeforeFill As Boolean = True) As Integer
        Dim Count As Integer = 0
        If DT.Columns.Count < 2 Then Throw New ArgumentException("Il datatable deve contenere almeno due colonne!", "Command")

        If ClearBeforeFill Then Control.Items.Clear()

        For Each DR As DataRow In DT.Rows
            If IDType Is GetType(Int32) Then
                Control.Items.Add(New IDText(Of Int32)(CType(DR.Item(0), Int32), CStr(DR.Item(1))))
            ElseIf IDType Is GetType(Int16) Then
                Control.Items.Add(New IDText(Of Int16)(CType(DR.Item(0), Int16), CStr(DR.Item(1))))
            ElseIf IDType Is GetType(Int64) Then
                Control.Items.Add(New IDText(Of Int64)(CType(DR.Item(0), Int64), CStr(DR.Item(1))))
            ElseIf IDType Is GetType(Integer) Then
                Control.Items.Add(New IDText(Of Integer)(CType(DR.Item(0), Integer), CStr(DR.Item(1))))
            ElseIf IDType Is GetType(Byte) Then
                Control.Items.Add(New IDText(Of Byte)(CType(DR.Item(0), Byte), CStr(DR.Item(1))))
            ElseIf IDType Is GetType(String) Then
                Control.Items.Add(New IDText(Of String)(CType(DR.Item(0), String), CType(DR.Item(1), String)))
            Else
                Throw New ArgumentException("Il tipo di ID specificato (" & IDType.Name & ") non è supportato. Utilizzare Int16, Int32, Int64, Integer, Byte o String", "IDType")
            End If
            Count += 1
        Next
        Return Count
    End Function

    ''' <summary>
    ''' Popola la combo specificata come indicato
    ''' </summary>
    ''' <param name="DT">Datatable da cui ricevere i dati.</param>
    ''' <param name="IDFieldName">Datafield dal quale prelevare l'ID da inserire</param>
    ''' <param name="TextFieldName">Datafield dal quale prelevare il Text degli articoli da inserire</param>
    ''' <param name="Control">Listbox da popolare</param>
    ''' <param name="IDType">Tipo di ID degli item (Int16, Int32, Int64, Integer, Byte o String)</param>
    ''' <param name="ClearBeforeFill">Pulire gli items dal controllo prima dell'inserimento degli item</param>
    ''' <returns>Numero di item inseriti</returns>
    Public Shared Function FillListControl(DT As DataTable, IDFieldName As String, TextFieldName As String, Control As ListBox, IDType As Type, Optional ClearBeforeFill As Boolean = True) As Integer
        Dim Count As Integer = 0
        If DT.Columns.Count < 2 Then Throw New ArgumentException("Il datatable deve contenere almeno due colonne!", "Command")

        If ClearBeforeFill Then Control.Items.Clear()

        For Each DR As DataRow In DT.Rows
            If IDType Is GetType(Int32) Then
                Control.Items.Add(New IDText(Of Int32)(CInt(DR.Item(IDFieldName)), CStr(DR.Item(TextFieldName))))
            ElseIf IDType Is GetType(Short) Then
                Control.Items.Add(New IDText(Of Int16)(CShort(DR.Item(IDFieldName)), CStr(DR.Item(TextFieldName))))
            ElseIf IDType Is GetType(Long) Then
                Control.Items.Add(New IDText(Of Int64)(CLng(DR.Item(IDFieldName)), CStr(DR.Item(TextFieldName))))
            ElseIf IDType Is GetType(Integer) Then
                Control.Items.Add(New IDText(Of Integer)(CInt(DR.Item(IDFieldName)), CStr(DR.Item(TextFieldName))))
            ElseIf IDType Is GetType(Byte) Then
                Control.Items.Add(New IDText(Of Byte)(CByte(DR.Item(IDFieldName)), CStr(DR.Item(TextFieldName))))
            ElseIf IDType Is GetType(String) Then
                Control.Items.Add(New IDText(Of String)(CStr(DR.Item(IDFieldName)), CStr(DR.Item(TextFieldName))))
            Else
                Throw New ArgumentException("Il tipo di ID specificato (" & IDType.Name & ") non è supportato. Utilizzare Int16, Int32, Int64, Integer, Byte o String", "IDType")
            End If
            Count += 1
        Next
        Return Count
    End Function


    ''' <summary>
    ''' Popola la combo specificata come indicato
    ''' </summary>
    ''' <param name="Command">Comando da eseguire per ottenere le righe da inserire nella combo</param>
    ''' <param name="Control">ToolStripCombo da popolare</param>
    ''' <param name="IDType">Tipo di ID degli item (Int16, Int32, Int64, Integer, Byte o String)</param>
    ''' <param name="ClearBeforeFill">Pulire gli items dal controllo prima dell'inserimento degli item</param>
    ''' <returns>Numero di item inseriti</returns>
    Public Function FillListControl(ByVal Command As String, ByVal Control As ToolStripComboBox, IDType As Type, Optional ByVal ClearBeforeFill As Boolean = True) As Integer
        Dim DT As DataTable = Me.GetDataTable(Command)
        If DT.Columns.Count < 2 Then Throw New ArgumentException("La query fornita deve ritornare almeno due colonne!", "Command")

        Return FillListControl(DT, Control, IDType, ClearBeforeFill)
    End Function

    ''' <summary>
    ''' Popola la combo specificata come indicato
    ''' </summary>
    ''' <param name="DT">Datatable da cui ricevere i dati.</param>
    ''' <param name="IDFieldName">Datafield dal quale prelevare l'ID da inserire</param>
    ''' <param name="TextFieldName">Datafield dal quale prelevare il Text degli articoli da inserire</param>
    ''' <param name="Control">Combobox da popolare</param>
    ''' <param name="IDType">Tipo di ID degli item (Int16, Int32, Int64, Integer, Byte o String)</param>
    ''' <param name="ClearBeforeFill">Pulire gli items dal controllo prima dell'inserimento degli item</param>
    ''' <returns>Numero di item inseriti</returns>
    Public Shared Function FillListControl(DT As DataTable, IDFieldName As String, TextFieldName As String, Control As ToolStripComboBox, IDType As Type, Optional ClearBeforeFill As Boolean = True) As Integer
        Dim Count As Integer = 0
        If DT.Columns.Count < 2 Then Throw New ArgumentException("Il datatable deve contenere almeno due colonne!", "Command")

        If ClearBeforeFill Then Control.Items.Clear()

        For Each DR As DataRow In DT.Rows
            If IDType Is GetType(Int32) Then
                Control.Items.Add(New IDText(Of Int32)(CInt(DR.Item(IDFieldName)), CStr(DR.Item(TextFieldName))))
            ElseIf IDType Is GetType(Short) Then
                Control.Items.Add(New IDText(Of Int16)(CShort(DR.Item(IDFieldName)), CStr(DR.Item(TextFieldName))))
            ElseIf IDType Is GetType(Long) Then
                Control.Items.Add(New IDText(Of Int64)(CLng(DR.Item(IDFieldName)), CStr(DR.Item(TextFieldName))))
            ElseIf IDType Is GetType(Integer) Then
                Control.Items.Add(New IDText(Of Integer)(CInt(DR.Item(IDFieldName)), CStr(DR.Item(TextFieldName))))
            ElseIf IDType Is GetType(Byte) Then
                Control.Items.Add(New IDText(Of Byte)(CByte(DR.Item(IDFieldName)), CStr(DR.Item(TextFieldName))))
            ElseIf IDType Is GetType(String) Then
                Control.Items.Add(New IDText(Of String)(CStr(DR.Item(IDFieldName)), CStr(DR.Item(TextFieldName))))
            Else
                Throw New ArgumentException("Il tipo di ID specificato (" & IDType.Name & ") non è supportato. Utilizzare Int16, Int32, Int64, Integer, Byte o String", "IDType")
            End If
            Count += 1
        Next
        Return Count
    End Function

    ''' <summary>
    ''' Popola la combo specificata come indicato
    ''' </summary>
    ''' <param name="DT">Datatable da cui ricevere i dati. Deve contenere almeno due colonne. La prima è l'ID, la seconda il Text.</param>
    ''' <param name="Control">ToolStripCombo da popolare</param>
    ''' <param name="IDType">Tipo di ID degli item (Int16, Int32, Int64, Integer, Byte o String)</param>
    ''' <param name="ClearBeforeFill">Pulire gli items dal controllo prima dell'inserimento degli item</param>
    ''' <returns>Numero di item inseriti</returns>
    Public Shared Function FillListControl(ByVal DT As DataTable, ByVal Control As ToolStripComboBox, IDType As Type, Optional ClearBeforeFill As Boolean = True) As Integer
        Dim Count As Integer = 0
        If DT.Columns.Count < 2 Then Throw New ArgumentException("Il datatable deve contenere almeno due colonne!", "Command")

        If ClearBeforeFill Then Control.Items.Clear()

        For Each DR As DataRow In DT.Rows
            If IDType Is GetType(Int32) Then
                Control.Items.Add(New IDText(Of Int32)(CType(DR.Item(0), Int32), CStr(DR.Item(1))))
            ElseIf IDType Is GetType(Int16) Then
                Control.Items.Add(New IDText(Of Int16)(CType(DR.Item(0), Int16), CStr(DR.Item(1))))
            ElseIf IDType Is GetType(Int64) Then
                Control.Items.Add(New IDText(Of Int64)(CType(DR.Item(0), Int64), CStr(DR.Item(1))))
            ElseIf IDType Is GetType(Integer) Then
                Control.Items.Add(New IDText(Of Integer)(CType(DR.Item(0), Integer), CStr(DR.Item(1))))
            ElseIf IDType Is GetType(Byte) Then
                Control.Items.Add(New IDText(Of Byte)(CType(DR.Item(0), Byte), CStr(DR.Item(1))))
            ElseIf IDType Is GetType(String) Then
                Control.Items.Add(New IDText(Of String)(CType(DR.Item(0), String), CType(DR.Item(1), String)))
            Else
                Throw New ArgumentException("Il tipo di ID specificato (" & IDType.Name & ") non è supportato. Utilizzare Int16, Int32, Int64, Integer, Byte o String", "IDType")
            End If
            Count += 1
        Next
        Return Count
    End Function
#End Region

#Region " CONVERSIONI / FILTRI / FORMATTERS "
    Public Shared Function GetFilterValue(ByVal Value As Date) As String
        ' Dates are written in en-US order, month before day, between # delimiters, as
        ' DataTable filter expressions expect.
        Return [String].Format("#{0}#", Value.ToString(enUSCulture))
    End Function
    Public Shared Function GetFilterValue(ByVal Value As Boolean) As String
        ' Filter expressions accept the literals True and False regardless of the current
        ' culture.
        Return CStr(IIf(Value, "True", "False"))
    End Function
    Public Shared Function GetFilterValue(ByVal Value As String) As String
        ' Nothing becomes the unquoted keyword NULL. Otherwise single quotes are doubled:
        ' O'Brien becomes 'O''Brien'.
        If Value Is Nothing Then Return "NULL"
        Return [String].Format("'{0}'", StringInQueryEncode(Value))
    End Function
    Public Shared Function GetFilterValue(ByVal Value As Byte) As String
        ' en-US keeps the decimal point and no digit grouping independent of the user's
        ' culture. Example: 1234.5 is written "1234.5" even where the comma is the decimal
        ' separator.
        Return Value.ToString(enUSCulture)
    End Function

    Public Shared Function GetFilterValue(ByVal Value As Int16) As String
        Return Value.ToString(enUSCulture)
    End Function
    Public Shared Function GetFilterValue(ByVal Value As Int32) As String
        Return Value.ToString(enUSCulture)
    End Function
    Public Shared Function GetFilterValue(ByVal Value As Int64) As String
        Return Value.ToString(enUSCulture)
    End Function
    <CLSCompliant(False)> _
    Public Shared Function GetFilterValue(ByVal Value As UInt16) As String
        Return Value.ToString(enUSCulture)
    End Function
    <CLSCompliant(False)> _
    Public Shared Function GetFilterValue(ByVal Value As UInt32) As String
        Return Value.ToString(enUSCulture)
    End Function
    <CLSCompliant(False)> _
    Public Shared Function GetFilterValue(ByVal Value As UInt64) As String
        Return Value.ToString(enUSCulture)
    End Function
    Public Shared Function GetFilterValue(ByVal Value As Decimal) As String
        Return Value.ToString(enUSCulture)
    End Function
    Public Shared Function GetFilterValue(ByVal Value As Single) As String
        Return Value.ToString(enUSCulture)
    End Function
    Public Shared Function GetFilterValue(ByVal Value As Double) As String
        Return Value.ToString(enUSCulture)
    End Function


    ''' <summary>
    ''' Converte un oggetto al tipo di dato specificato
    ''' </summary>
    ''' <param name="Value">Dato da convertire</param>
    ''' <param name="DBType">Tipo di destinazione</param>
    ''' <exception cref="NotSupportedException">Conversione dal tipo di dato non supportata. Per trasformare gli stati in formato stringa utilizzare SetParam</exception>
    Public Shared Function ConvertDBType(Value As Object, DBType As DbType) As Object
        Select Case DBType
            Case DbType.AnsiString, DbType.String, DbType.AnsiStringFixedLength, DbType.StringFixedLength, DbType.Xml
                ' Strings, fixed-length strings and Xml all become a plain String.
                Return CStr(Value)

            Case DbType.Boolean
                ' Value must not be Nothing for Boolean and Guid, because GetType is called on
                ' it. Strings are passed to SHA.ConvertToBoolean with False as its second
                ' argument.
                If Value.GetType Is GetType(String) Then
                    Return SHA.ConvertToBoolean(CStr(Value), False)
                Else
                    Return CBool(Value)
                End If

            Case DbType.Byte
                Return CByte(Value)

            Case DbType.Currency, DbType.Decimal
                Return CDec(Value)

            Case DbType.Date, DbType.Time, DbType.DateTime
                Return CDate(Value)

            Case DbType.Double
                Return CDbl(Value)

            Case DbType.Guid
                If Value.GetType Is GetType(String) Then
                    ' String values must be in a format the Guid constructor accepts, or it
                    ' throws FormatException.
                    Return New Guid(CStr(Value))
                Else
                    Return CType(Value, Guid)
                End If

            Case DbType.Int16
                Return CShort(Value)

            Case DbType.Int32
                Return CInt(Value)

            Case DbType.Int64
                Return CLng(Value)

            Case DbType.Object
                Return Value

            Case DbType.SByte
                ' SByte values come back as Short (Int16).
                Return CShort(Value)

            Case DbType.Single
                Return CSng(Value)

            Case DbType.UInt16
                Return CUShort(Value)

            Case DbType.UInt32
                Return CUInt(Value)

            Case DbType.UInt64
                Return CULng(Value)

            Case DbType.VarNumeric
                Return CDec(Value)

            Case Else
                ' Types not listed, for example Binary and DateTimeOffset, are rejected rather
                ' than passed through.
                Throw New NotSupportedException("Tipo dati " & DBType.ToString & " non supportato da ConvertDBType")
        End Select
    End Function

    ''' <summary>
    ''' Ritorna il puntatore al parametro richiesto
    ''' </summary>
    ''' <param name="CMD">Comando da esaminare</param>
    ''' <param name="ParamName">Nome del parametro</param>
    ''' <exception cref="DataException">Parametro richiesto non presente</exception>
    Public Shared Function GetParam(ByVal CMD As IDbCommand, ByVal ParamName As String, Optional ByVal ThrowExceptions As Boolean = True) As IDbDataParameter
        ' With ThrowExceptions False, a missing name returns Nothing instead of throwing.
        If CMD.Parameters.IndexOf(ParamName) >= 0 Then
            Return CType(CMD.Parameters.Item(ParamName), IDbDataParameter)
        Else
            If ThrowExceptions Then Throw New ArgumentException("Parametro """ & ParamName & """ non trovato nel comando.", ParamName)
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Ritorna la stringa di valore in formato query sicuro
    ''' </summary>
    ''' <param name="value">Stringa da convertire</param>
    Public Shared Function StringInQueryEncode(ByVal value As String) As String
        ' Only single quotes are doubled, so the result is fit only inside a single-quoted
        ' literal. A Nothing value throws.
        Return value.Replace("'", "''")
    End Function

    Private Shared Sub AppendSqlException(ex As Exception, SB As StringBuilder)
        ' Callers must pass a System.Data.SqlClient.SqlException. Any other type makes this
        ' CType throw InvalidCastException.
        Dim SQLErrs As SqlException = CType(ex, SqlException)
        ' Continuation lines are indented by 11 spaces, the width of "Message:   ", so
        ' multi-line messages stay aligned under the value column.
        SB.Append(String.Format("Message:   {0}{1}", SQLErrs.Message.Replace(vbNewLine, vbNewLine & "           "), vbNewLine))
        SB.Append(String.Format("Source:    {0}{1}", SQLErrs.Source, vbNewLine))
        SB.Append(String.Format("State:     {0}{1}", SQLErrs.State, vbNewLine))
        SB.Append(String.Format("Procedure: {0}{1}", SQLErrs.Procedure, vbNewLine))
        For I As Integer = 0 To SQLErrs.Errors.Count - 1
            SB.Append(String.Format("   --- ERROR {0} ---{1}", I + 1, vbNewLine))
            SB.Append(String.Format("   Server:     {0}{1}", SQLErrs.Errors(I).Server, vbNewLine))
            ' The 15-space indent matches the width of "   Message:    " in the per-error
            ' block.
            SB.Append(String.Format("   Message:    {0}{1}", SQLErrs.Errors(I).Message.Replace(vbNewLine, vbNewLine & "               "), vbNewLine))
            SB.Append(String.Format("   Number:     {0}{1}", SQLErrs.Errors(I).Number, vbNewLine))
            SB.Append(String.Format("   Class:      {0}{1}", SQLErrs.Errors(I).Class, vbNewLine))
            SB.Append(String.Format("   LineNumber: {0}{1}", SQLErrs.Errors(I).LineNumber, vbNewLine))
            SB.Append(String.Format("   Source:     {0}{1}", SQLErrs.Errors(I).Source, vbNewLine))
            SB.Append(String.Format("   Procedure:  {0}{1}", SQLErrs.Errors(I).Procedure, vbNewLine))
            SB.Append(String.Format("   State:      {0}{1}", SQLErrs.Errors(I).State, vbNewLine))
        Next
        SB.Append(String.Format("Stacktrace:{0}{1}{0}{0}", vbNewLine, SQLErrs.StackTrace))
    End Sub

    ''' <summary>
    ''' Restituisce le info ottenibili dall'exception
    ''' </summary>
    ''' <param name="ex">Eccezione da descrivere</param>
    Public Shared Function ExceptionToString(ByRef ex As Exception) As String
        Dim SB As New StringBuilder
        SB.Append(String.Format("Type:      {0}{1}", ex.GetType.Name, vbNewLine))
        ' The match is on the type name's suffix, not the exact type.
        If ex.GetType.Name.EndsWith("SqlException") Then
            AppendSqlException(ex, SB)
        Else
            SB.Append(ex.ToString)
        End If
        ' Recurses down the whole InnerException chain, one section per level.
        If ex.InnerException IsNot Nothing Then
            SB.Append("--- INNER EXCEPTION ---")
            SB.Append(vbNewLine)
            SB.Append(ExceptionToString(ex.InnerException))
            SB.Append(vbNewLine & vbNewLine)
        End If
        Return SB.ToString()
    End Function

    Private Shared Function GetSQLExceptionMessage(ByVal ex As Exception) As String
        Dim CastedException As SqlException = CType(ex, SqlException)
        Return CastedException.Message
    End Function

    Public Shared Function ExceptionMessage(ByVal ex As Exception) As String
        ex = SHA.GetInnerException(ex) 'ricava l'eccezione più specifica possibile
        ' Exact type comparison: classes derived from SqlException fall to the generic Message
        ' branch.
        If ex.GetType Is GetType(SqlException) Then
            Return GetSQLExceptionMessage(ex)
        Else
            Return ex.Message
        End If
    End Function

    Public Shared Function DataRowToString(ByVal DR As DataRow) As String
        Dim SB As New StringBuilder
        Dim DT As DataTable = DR.Table
        Dim DC As DataColumn
        ' NotFirst starts True and is set False after the first column. The Not test therefore
        ' writes ", " before every column except the first.
        Dim NotFirst As Boolean = True

        SB.Append(IsNullOrEmpty(DT.TableName, "Tabella senza nome"))
        SB.Append("(")
        For Each DC In DT.Columns
            If Not NotFirst Then SB.Append(", ")
            NotFirst = False

            SB.Append(DC.ColumnName)
            SB.Append(" = ")
            If DC.DataType Is GetType(String) Then
                SB.Append("""")
                SB.Append(IsNull(DR.Item(DC.Ordinal), "<NULL>"))
                SB.Append("""")
            Else
                SB.Append(IsNull(DR.Item(DC.Ordinal), "<NULL>"))
            End If
        Next
        SB.Append(")")

        Return SB.ToString()
    End Function

    ''' <summary>
    ''' Azzera i parametri del comando specificato
    ''' </summary>
    ''' <param name="Command">Comando di cui azzerare i parametri</param>
    Public Shared Sub AssignNullToParams(Command As IDbCommand)
        For Each P As IDataParameter In Command.Parameters
            ' Overwrites every parameter, including output and return-value ones, with DBNull.
            P.Value = DBNull.Value
        Next
    End Sub

    ''' <summary>
    ''' Ottiene una stringa descrivendo il comando e i suoi parametri
    ''' </summary>
    ''' <param name="Cmd">Comando</param>
    Public Shared Function CommandToString(ByRef Cmd As IDbCommand) As String
        If Cmd IsNot Nothing Then
            Dim SB As New StringBuilder(1000)
            Dim P As IDataParameter

            For Each P In Cmd.Parameters
                Select Case P.DbType
                    Case DbType.Binary
                        Dim BinaryValue As String
                        If P.Value Is Nothing OrElse P.Value Is DBNull.Value Then
                            BinaryValue = "<NULL>"
                        Else
                            ' A Binary parameter whose value is not a Byte array makes this
                            ' CType throw.
                            BinaryValue = ZENMEFEN.Binary.GetHexStr(CType(P.Value, Byte()), " ")
                        End If
                        SB.Append(P.ParameterName & "=" & BinaryValue)
                    Case DbType.Guid
                        Dim GuidValue As String
                        If P.Value IsNot Nothing AndAlso P.Value IsNot DBNull.Value Then
                            ' A Guid parameter must hold a System.Guid. A string value makes
                            ' this CType throw.
                            GuidValue = CType(P.Value, System.Guid).ToString
                        Else
                            GuidValue = "<NULL>"
                        End If
                        SB.Append(P.ParameterName & "=" & GuidValue)
                    Case Else
                        SB.Append(P.ParameterName & "=" & CStr(IsNull(P.Value, "<NULL>")))
                End Select
                SB.Append(" (direction: " & P.Direction.ToString & _
                                   ", type: " & P.DbType.ToString & _
                                   ", sourcecolumn: " & P.SourceColumn & _
                                   ")")

                SB.Append(vbNewLine)
            Next

            ' Format index {0} is the newline. {1} to {4} are text, timeout, type and the
            ' parameter lines.
            Return String.Format("CommandText: {1}{0}CommandTimeout: {2} sec.{0}CommandType: {3}{0}Seguono parametri:{0}{4}", _
                                 vbNewLine, Cmd.CommandText, Cmd.CommandTimeout, _
                                 Cmd.CommandType.ToString, SB.ToString)

        Else
            Return "Nothing"
        End If
    End Function

    Public Shared Sub SetParameters(CMD As IDbCommand, ParamArray ParamValues As ParamValue())
        For Each PV As ParamValue In ParamValues
            SetParameter(CMD, PV.Name, PV.Value)
        Next
    End Sub

    ''' <summary>
    ''' Setta il valore di un parametro del comando specificato.
    ''' </summary>
    ''' <param name="CMD">Comando con il quale è in grado di interagire</param>
    ''' <param name="ParamName">Nome del parametro</param>
    ''' <param name="ParamValue">Valore da assegnare (Nothing = DBNull)</param>
    Public Shared Sub SetParameter(CMD As IDbCommand, ParamName As String, ParamValue As Object)
        If ParamValue Is Nothing Then
            ParamValue = DBNull.Value
        End If
        ' The parameter must already exist. Lookup of a missing name throws, with the
        ' exception type chosen by the provider. Nothing is stored as DBNull.Value.
        CType(CMD.Parameters(ParamName), IDbDataParameter).Value = ParamValue
    End Sub

    Public Shared Sub SetParameter(CMD As IDbCommand, ParamIndex As Integer, ParamValue As Object)
        If ParamValue Is Nothing Then
            ParamValue = DBNull.Value
        End If
        CType(CMD.Parameters(ParamIndex), IDbDataParameter).Value = ParamValue
    End Sub

    Public Shared Sub SetParam(Of ValueType)(CMD As IDbCommand, ParamName As String, ParamValue As ValueType)
        Dim BoxedValue As Object

        'Assegnazione valore
        If ParamValue Is Nothing Then
            BoxedValue = DBNull.Value
        Else
            BoxedValue = ParamValue
        End If
        CType(CMD.Parameters(ParamName), IDbDataParameter).Value = BoxedValue
    End Sub

    Public Shared Sub SetParam(Of ValueType)(CMD As IDbCommand, ParamIndex As Integer, ParamValue As ValueType)
        Dim BoxedValue As Object

        'Assegnazione valore
        If ParamValue Is Nothing Then
            BoxedValue = DBNull.Value
        Else
            BoxedValue = ParamValue
        End If
        CType(CMD.Parameters(ParamIndex), IDbDataParameter).Value = BoxedValue
    End Sub

    Public Shared Sub SetParam(Of ValueType As Structure)(CMD As IDbCommand, ParamName As String, ParamValue As Nullable(Of ValueType))
        Dim BoxedValue As Object

        'Assegnazione valore
        If ParamValue.HasValue Then
            ' Boxing a Nullable that has a value boxes the underlying value, so the parameter
            ' receives a plain Integer, Date and so on, not a Nullable.
            BoxedValue = ParamValue
        Else
            BoxedValue = DBNull.Value
        End If
        CType(CMD.Parameters(ParamName), IDbDataParameter).Value = BoxedValue
    End Sub

    Public Shared Sub SetParam(Of ValueType As Structure)(CMD As IDbCommand, ParamIndex As Integer, ParamValue As Nullable(Of ValueType))
        Dim BoxedValue As Object

        'Assegnazione valore
        If ParamValue.HasValue Then
            BoxedValue = ParamValue
        Else
            BoxedValue = DBNull.Value
        End If
        CType(CMD.Parameters(ParamIndex), IDbDataParameter).Value = BoxedValue
    End Sub

    Public Shared Sub SetParam(Of ValueType)(CMD As IDbCommand, ParamName As String, ParamValue As ValueType, NullValue As ValueType)
        Dim BoxedValue As Object

        'Assegnazione valore
        If ParamValue Is Nothing OrElse ParamValue.Equals(NullValue) Then
            BoxedValue = DBNull.Value
        Else
            BoxedValue = ParamValue
        End If
        CType(CMD.Parameters(ParamName), IDbDataParameter).Value = BoxedValue
    End Sub

    Public Shared Sub SetParam(Of ValueType)(CMD As IDbCommand, ParamIndex As Integer, ParamValue As ValueType, NullValue As ValueType)
        Dim BoxedValue As Object

        'Assegnazione valore
        If ParamValue Is Nothing OrElse ParamValue.Equals(NullValue) Then
            BoxedValue = DBNull.Value
        Else
            BoxedValue = ParamValue
        End If
        CType(CMD.Parameters(ParamIndex), IDbDataParameter).Value = BoxedValue
    End Sub

    Public Shared Function DataTableHasChanges(ByVal DT As DataTable) As Boolean
        For Each DR As DataRow In DT.Rows
            ' Added, Modified and Deleted rows all count as changes. An empty table returns
            ' False.
            If DR.RowState <> DataRowState.Unchanged Then Return True
        Next
        Return False
    End Function

    Public Shared Function DataSetHasChanges(ByVal DS As DataSet) As Boolean
        For Each DT As DataTable In DS.Tables
            ' True as soon as one table has a changed row. An empty DataSet gives False.
            If DataTableHasChanges(DT) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Unisce due DataTable
    ''' </summary>
    ''' <param name="MainDataTable">DataTable principale (che sarà modificato durante la procedura)</param>
    ''' <param name="DataTableToMerge">DataTable da aggiunge alle righe del DT principale se la chiave non è presente</param>
    ''' <param name="KeyColumn">Chiave primaria delle tabelle</param>
    ''' <param name="KeyDataType">Tipo della chiave</param>
    ''' <remarks>NB: Il DT deve avere la colonne citate. In aggiunta, una colonna con lo stesso nome presente nel DT principale sarà ignorata</remarks>
    Public Shared Function MergeDataTables(ByVal MainDataTable As DataTable, ByVal DataTableToMerge As DataTable, KeyColumn As String, KeyDataType As Type) As DataTable
        'Select DA USARE PER ORA
        Dim S As String
        If KeyDataType Is GetType(String) Then
            ' The filter templates differ by key type. Example: "Id = {0}" with 42 gives "Id =
            ' 42", and a string key O'Brien gives "Name = 'O''Brien'" after the quote doubling
            ' below.
            S = KeyColumn + " = '{0}'"
        ElseIf KeyDataType Is GetType(Date) Then
            ' Replace binds to the literal only, so dots in KeyColumn are kept. The template
            ' becomes " = #{0:yyyy-MM-dd HH:mm:ss}#".
            S = KeyColumn + " = #{0:yyyy-MM-dd HH.mm.ss}#".Replace(".", ":")
        Else
            ' Non-string, non-date keys are formatted by String.Format with the current
            ' culture.
            S = KeyColumn + " = {0}"
        End If

        For Each NewDR As DataRow In DataTableToMerge.Rows
            Dim KeyValue As Object = NewDR.Item(KeyColumn)
            If KeyDataType Is GetType(String) AndAlso TypeOf KeyValue Is String Then KeyValue = StringInQueryEncode(CStr(KeyValue))
            ' Rows whose key already exists in MainDataTable are skipped, not updated. A key
            ' repeated inside DataTableToMerge is added once, because the second copy finds
            ' the first.
            If MainDataTable.Select(String.Format(S, KeyValue)).Length = 0 Then
                'Metodo senza infamate
                Dim MainNewDR As DataRow = MainDataTable.Rows.Add
                For Each C As DataColumn In DataTableToMerge.Columns
                    ' Columns absent from MainDataTable are ignored. Main-table columns
                    ' missing from the merged table keep their defaults.
                    If MainDataTable.Columns.Contains(C.ColumnName) Then
                        MainNewDR.Item(C.ColumnName) = NewDR.Item(C.ColumnName)
                    End If
                Next
            End If
        Next
        Return MainDataTable
    End Function

    ''' <summary>
    ''' Each listed column must exist in DT. Returns the number of rows touched, not cells: a
    ''' row with two NULL columns counts once.
    ''' </summary>
    Public Shared Function DataTableChangeNullValues(ByVal DT As DataTable, SubstituteToNullValues As Object, ByVal AcceptAllChanges As Boolean, ParamArray ColumnsToCheck As String()) As Integer
        Dim ColumnName As String
        Dim RowChanged As Boolean

        Dim RowsChanged As Integer = 0
        For Each DR As DataRow In DT.Rows
            RowChanged = False
            For Each ColumnName In ColumnsToCheck
                If DR.IsNull(ColumnName) Then
                    DR.Item(ColumnName) = SubstituteToNullValues
                    RowChanged = True
                End If
            Next

            If RowChanged Then
                RowsChanged += 1
                ' AcceptChanges on the row makes the substitution look original. Rows that
                ' were Added or Modified also become Unchanged, losing their pending state.
                If AcceptAllChanges Then DR.AcceptChanges()
            End If
        Next
        Return RowsChanged
    End Function

    Public Shared Sub DataTableAcceptChanges(ByVal DT As DataTable)
        For Each DR As DataRow In DT.Rows
            ' Row-by-row equivalent of DataTable.AcceptChanges for every row in DT.Rows.
            DR.AcceptChanges()
        Next
    End Sub

    Public Shared Sub DataTableRejectChanges(ByVal DT As DataTable)
        For Each DR As DataRow In DT.Rows
            DR.RejectChanges()
        Next
    End Sub

    ''' <summary>
    ''' Produces an unbound copy of a command, first through ICloneable and otherwise, for
    ''' SqlCommand only, by copying text, timeout, type and parameters.
    ''' </summary>
    Public Shared Function CloneDBCommand(Cmd As IDbCommand) As IDbCommand
        Dim CT As Type = Cmd.GetType
        Dim NewIDBC As IDbCommand = Nothing

        'Prova da Interfaccia ICloneable
        For Each T As Type In CT.GetInterfaces()
            ' A clone obtained through ICloneable keeps the source's connection and
            ' transaction until they are cleared below.
            If T Is GetType(ICloneable) Then
                NewIDBC = CType(CType(Cmd, ICloneable).Clone, IDbCommand)
                Exit For
            End If
        Next

        If NewIDBC Is Nothing Then
            'Prova da classe dedicata
            If CT Is GetType(SqlCommand) Then
                Dim SQLCmd As SqlCommand = CType(Cmd, SqlCommand)
                Dim NewCmd As New SqlCommand

                NewCmd.CommandText = SQLCmd.CommandText
                NewCmd.CommandTimeout = SQLCmd.CommandTimeout
                NewCmd.CommandType = SQLCmd.CommandType

                For Each P As SqlParameter In SQLCmd.Parameters
                    ' Copies the parameter's settings and its current Value into a new
                    ' SqlParameter, so the copy is not attached to the source command.
                    Dim NewParam As New SqlParameter(P.ParameterName, P.SqlDbType, P.Size, P.Direction, _
                                                           P.IsNullable, P.Precision, P.Scale, P.SourceColumn, _
                                                            P.SourceVersion, P.Value)
                    NewParam.Offset = P.Offset
                    NewCmd.Parameters.Add(NewParam)
                Next

                Return NewCmd
            Else
                ' Commands that are neither ICloneable nor SqlCommand cannot be copied.
                ' Clone(True) propagates this exception.
                Throw New ApplicationException("L'oggetto " & CT.Name & " non supporta l'interfaccia ICloneable e non è un SqlCommand")
            End If
        Else
            'Svuota connessione
            NewIDBC.Connection = Nothing
            NewIDBC.Transaction = Nothing
            Return NewIDBC
        End If
    End Function

    ''' <summary>
    ''' Restituisce un clone della classe attuale
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Clones stored commands too. Use Clone(False) to avoid the exception raised for
        ' uncloneable command types.
        Return Clone(True)
    End Function

    ''' <summary>
    ''' Restituisce un clone della classe attuale
    ''' </summary>
    Public Function Clone(CloneCommands As Boolean) As Object
        ' The copy shares connection string, provider and timeout only. It has no open
        ' connection or transaction, no event handlers, a fresh Name, and is owned by the
        ' thread calling Clone.
        Dim DM As New DataMaster(Me.pConnectionString, Me.DataProvider, Me.CommandTimeout)
        DM.CustomDataProviderTag = Me.CustomDataProviderTag
        DM.UseQuickFail = Me.UseQuickFail
        DM.CrossThreadCheck = Me.CrossThreadCheck

        If CloneCommands Then
            Dim KEY As String
            For Each KEY In Me.pCommands.Keys
                ' Every stored command is copied and unbound from its connection, under the
                ' same key.
                DM.Commands.Add(KEY, CloneDBCommand(Me.pCommands(KEY)))
            Next
        End If

        Return DM
    End Function
#End Region

End Class
