' Rewires table adapter objects, found by reflection, onto a connection and transaction supplied
' by the caller. BeginTransaction reads an adapter's non-public Connection, opens it when it is
' closed and starts a transaction. It then hands both to SetTableAdapter, which pushes them into
' the adapter's insert, update and delete commands, into every command in its CommandCollection,
' and back into its Connection property. SetTableAdapterManager does the same for each adapter
' held by a manager object, after optionally creating missing adapters through
' InstantiateTableAdapters. Members are found by fixed property names, and in the setter methods a
' missing property is skipped rather than reported.
Imports System.Reflection
Imports System.Data

''' <summary>
''' All members are Shared and keep no state, so each call works only on the objects passed in.
''' </summary>
Public Class TableAdapterHelper

    ''' <summary>
    ''' Initialize and open a new  connection and assign it to all command in the TableAdapter
    ''' </summary>
    ''' <param name="MyTableAdapter">Your TableAdapter</param>
    ''' <returns>a transaction object</returns>
    Public Shared Function BeginTransaction(ByVal MyTableAdapter As Object) As IDbTransaction
        ' Defaults to ReadUncommitted, so reads inside this transaction can see changes that other
        ' transactions have not yet committed.
        Return TableAdapterHelper.BeginTransaction(MyTableAdapter, IsolationLevel.ReadUncommitted)
    End Function

    ''' <summary>
    ''' Initialize and open a new  connection and assign it to all command in the TableAdapter
    ''' </summary>
    ''' <param name="MyTableAdapter">Your TableAdapter</param>
    ''' <param name="MyIsolationLevel">Isolation Level for transaction</param>
    ''' <returns>a transaction object</returns>
    Public Shared Function BeginTransaction(ByVal MyTableAdapter As Object, ByVal MyIsolationLevel As IsolationLevel) As IDbTransaction

        Dim T As Type = MyTableAdapter.GetType

        ' Precondition: the adapter has a non-public Connection property that already holds a
        ' connection, since Conn is used below without a null check.
        Dim Conn As IDbConnection = PrivateGetConnection(MyTableAdapter)
        ' Only a Closed connection is opened; an already open one is reused, so a transaction can
        ' be begun on a connection the caller opened.
        If Conn.State = ConnectionState.Closed Then
            Conn.Open()
        End If

        ' SetTableAdapter assigns Conn and T1 together so every command runs inside this
        ' transaction; the caller owns T1 and must commit or roll it back.
        Dim T1 As IDbTransaction = Conn.BeginTransaction(MyIsolationLevel)
        SetTableAdapter(MyTableAdapter, Conn, T1)

        Return T1

    End Function

    ''' <summary>
    ''' Set a Connection and a Transaction to TableAdapter
    ''' </summary>
    ''' <param name="MyTableAdapter">TableAdapter to be configured</param>
    ''' <param name="Connection">connection to assign</param>
    ''' <param name="MyTransaction">transaction to assign (optional)</param>
    Public Shared Sub SetTableAdapter(ByVal MyTableAdapter As Object, ByVal Connection As IDbConnection, Optional ByVal MyTransaction As IDbTransaction = Nothing, Optional ByVal CommandTimeout As Integer = -1)

        Dim T As Type = MyTableAdapter.GetType

        '
        ' Get Adapter object
        '
        Dim MyAdapterProperty As PropertyInfo = T.GetProperty("Adapter", BindingFlags.NonPublic Or BindingFlags.Instance)
        ' The non-public Adapter value is converted to IDbDataAdapter; when the property is
        ' missing, MyAdapter stays Nothing and the update commands below are skipped.
        Dim MyAdapter As IDbDataAdapter = If(MyAdapterProperty IsNot Nothing,
                 MyAdapterProperty.GetValue(MyTableAdapter, Nothing),
                 Nothing)

        '
        ' Get CommandCollection array
        '
        Dim MyCommandCollectionProperty As PropertyInfo = T.GetProperty("CommandCollection", BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)
        ' A missing CommandCollection becomes an empty array, so the loop below runs zero times.
        Dim MyCommandCollection As IDbCommand() = If(MyCommandCollectionProperty IsNot Nothing,
                 MyCommandCollectionProperty.GetValue(MyTableAdapter, Nothing),
                 New IDbCommand() {})

        If MyTableAdapter Is Nothing Then
            Throw New System.ArgumentNullException("MyTableAdapter")
        End If

        '
        ' input value ->assign
        '
        If MyAdapter IsNot Nothing Then
            ' The commands are read through DbDataAdapter, so an adapter type that does not derive
            ' from it is rejected with an ArgumentException.
            If Not MyAdapter.GetType.IsSubclassOf(GetType(System.Data.Common.DbDataAdapter)) Then
                Throw New ArgumentException("MyTableAdapter.Adapter type (" & MyAdapter.GetType.Name & ") is not a subclass of DbDatAdapter")
            End If
            Dim MyAdapterDb As System.Data.Common.DbDataAdapter = MyAdapter
            ' Each command may be Nothing and is then skipped, and SelectCommand is not rewired
            ' here; a Nothing MyTransaction clears any transaction the command had.
            If MyAdapterDb.DeleteCommand IsNot Nothing Then
                MyAdapterDb.DeleteCommand.Connection = Connection
                MyAdapterDb.DeleteCommand.Transaction = MyTransaction
                ' -1 means keep the command's current timeout, and any value from 0 upward is
                ' applied; for example, CommandTimeout 30 sets 30 seconds.
                If CommandTimeout > -1 Then
                    MyAdapterDb.DeleteCommand.CommandTimeout = CommandTimeout
                End If
            End If
            If MyAdapterDb.InsertCommand IsNot Nothing Then
                MyAdapterDb.InsertCommand.Connection = Connection
                MyAdapterDb.InsertCommand.Transaction = MyTransaction
                If CommandTimeout > -1 Then
                    MyAdapterDb.InsertCommand.CommandTimeout = CommandTimeout
                End If
            End If
            If MyAdapterDb.UpdateCommand IsNot Nothing Then
                MyAdapterDb.UpdateCommand.Connection = Connection
                MyAdapterDb.UpdateCommand.Transaction = MyTransaction
                If CommandTimeout > -1 Then
                    MyAdapterDb.UpdateCommand.CommandTimeout = CommandTimeout
                End If
            End If
        End If
        ' Every command in the collection follows the same connection, transaction and timeout
        ' rule as the adapter's commands above.
        For Each cmd As IDbCommand In MyCommandCollection
            cmd.Connection = Connection
            cmd.Transaction = MyTransaction
            If CommandTimeout > -1 Then
                cmd.CommandTimeout = CommandTimeout
            End If
        Next

        'TableAdapter property imposto connessione
        If Connection IsNot Nothing Then
            ' When Connection is Nothing, the commands above lose their connection but the
            ' adapter's own Connection property keeps its previous value.
            PrivateSetConnection(MyTableAdapter, Connection)
        End If

    End Sub

    ''' <summary>
    ''' Initialize all invalid TableAdapter in a DataLayer.XXXTableAdapterManager
    ''' </summary>
    Public Shared Sub InstantiateTableAdapters(ByVal TableAdapterManager As Object)

        Dim P As PropertyInfo()


        Dim TableAdapterManagerType As Type = TableAdapterManager.GetType
        ' GetProperties returns only public properties, and each one whose name ends in
        ' TableAdapter is treated as an adapter slot.
        P = TableAdapterManagerType.GetProperties

        Dim T As Type
        Dim o As Object
        For Each MyProperty As PropertyInfo In P
            If MyProperty.Name.EndsWith("TableAdapter") Then
                T = MyProperty.PropertyType

                o = MyProperty.GetValue(TableAdapterManager, Nothing)
                If o Is Nothing Then
                    ' Builds the adapter with its public parameterless constructor and stores it
                    ' through the property's setter; a slot that already holds an adapter is kept,
                    ' so a second call creates nothing.
                    o = T.GetConstructor(New Type() {}).Invoke(New Object() {})
                    MyProperty.SetValue(TableAdapterManager, o, Nothing)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Imposta Connection e Transazione su TableAdapterManager
    ''' </summary>
    ''' <param name="TableAdapterManager">TableAdapterManager object relating to DataLayer</param>
    ''' <param name="Connection">Connection</param>
    ''' <param name="Transaction">Transaction</param>
    ''' <param name="InstantiateTableAdapters">Initializin all fiels Null in TableAdapterManager insance</param>
    ''' <param name="ClearBeforeFill">Force TAbleAdapter.ClearBeforeFillProperty</param>
    Public Shared Sub SetTableAdapterManager(ByVal TableAdapterManager As Object,
                                              ByVal Connection As IDbConnection,
                                              Optional ByVal Transaction As IDbTransaction = Nothing,
                                              Optional ByVal InstantiateTableAdapters As Boolean = True,
                                              Optional ByVal ClearBeforeFill As TriState = TriState.UseDefault,
                                              Optional ByVal CommandTimeout As Integer = -1)

        'Read TableAdapterManager type
        Dim TableAdapterManagerType As Type = TableAdapterManager.GetType

        'Initialize null tableadapters
        If InstantiateTableAdapters Then
            ' Runs before the loop below so that newly created adapters also receive the
            ' connection, transaction and timeout.
            TableAdapterHelper.InstantiateTableAdapters(TableAdapterManager)
        End If

        'Read TableAdapters as property
        Dim P As PropertyInfo()
        P = TableAdapterManagerType.GetProperties

        Dim PConnection As PropertyInfo
        If Connection IsNot Nothing Then
            ' The manager's own public Connection property is set only when a connection is given
            ' and the property exists.
            PConnection = TableAdapterManagerType.GetProperty("Connection", BindingFlags.Public Or BindingFlags.Instance)
            If PConnection IsNot Nothing Then
                PConnection.SetValue(TableAdapterManager, Connection, Nothing)
            End If
        End If

        Dim MyTableAdapter As Object
        Dim ClearBeforeFillPropertyTableAdapter As PropertyInfo
        For Each MyProperty As PropertyInfo In P
            If MyProperty.Name.EndsWith("TableAdapter") Then
                MyTableAdapter = MyProperty.GetValue(TableAdapterManager, Nothing)
                ' Adapter slots that are still Nothing, which is possible when
                ' InstantiateTableAdapters is False, get no connection.
                If MyTableAdapter IsNot Nothing Then

                    'Set 
                    SetTableAdapter(MyTableAdapter, Connection, Transaction, CommandTimeout)

                    'ClearBeforeFill
                    If ClearBeforeFill <> TriState.UseDefault Then
                        ClearBeforeFillPropertyTableAdapter = MyTableAdapter.GetType.GetProperty("ClearBeforeFill", BindingFlags.Instance Or BindingFlags.Public)
                        If ClearBeforeFillPropertyTableAdapter IsNot Nothing Then
                            ' TriState.True sets ClearBeforeFill to True and TriState.False sets
                            ' it to False; UseDefault is filtered out above and leaves the
                            ' adapter's setting untouched.
                            ClearBeforeFillPropertyTableAdapter.SetValue(MyTableAdapter, ClearBeforeFill <> TriState.False, Nothing)
                        End If
                    End If
                End If

            End If
        Next

    End Sub

    Private Shared Function PrivateGetConnection(ByVal MyTableAdapter As Object) As IDbConnection
        ' Looks only for a non-public instance Connection property, so a public one is not found;
        ' the result is Nothing when no such property exists.
        Dim PConnection As PropertyInfo = MyTableAdapter.GetType.GetProperty("Connection", BindingFlags.Instance Or BindingFlags.NonPublic)
        If PConnection Is Nothing Then Return Nothing
        Return PConnection.GetValue(MyTableAdapter, Nothing)
    End Function

    Private Shared Sub PrivateSetConnection(ByVal MyTableAdapter As Object, ByVal MyConnection As IDbConnection)
        ' Does nothing when the adapter has no non-public Connection property.
        Dim PConnection As PropertyInfo = MyTableAdapter.GetType.GetProperty("Connection", BindingFlags.Instance Or BindingFlags.NonPublic)
        If PConnection IsNot Nothing Then
            PConnection.SetValue(MyTableAdapter, MyConnection, Nothing)
        End If
    End Sub

End Class
