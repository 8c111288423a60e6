Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports System.Collections.Specialized
Imports System.IO

<Serializable(), DefaultProperty("Items")> _
Public Class EventsLog
    Inherits System.Collections.CollectionBase
    Implements ISerializable


#Region " Costruttori "


    Private Sub New(ByVal info As SerializationInfo, _
                ByVal context As StreamingContext)
        pSynchronizingForm = Nothing

        With info
            pSourceTypes = .GetValue("SourceTypes", GetType(System.Collections.Specialized.StringCollection))
            pMaxCount = .GetUInt32("MaxCount")
            pDebugRecord = .GetBoolean("DebugRecord")

            Dim i As Integer
            Dim item As EventsLogItem
            For i = 0 To .GetInt32("List.Count") - 1
                item = .GetValue("List" & i, GetType(EventsLogItem))
                Me.List.Add(item)
            Next
        End With
    End Sub
    ' Implements the ISerializable.GetObjectData method.
    Public Sub GetObjectData(ByVal info As SerializationInfo, _
        ByVal context As StreamingContext) _
        Implements ISerializable.GetObjectData

        Dim i As Integer = 0
        Dim item As EventsLogItem

        With info
            .AddValue("SourceTypes", pSourceTypes)
            .AddValue("MaxCount", pMaxCount)
            .AddValue("DebugRecord", pDebugRecord)
            .AddValue("List.Count", Me.List.Count)
            For Each item In Me.List
                .AddValue("List" & i, item)
                i += 1
            Next
        End With
    End Sub
#End Region

#Region " Procesing "
    Protected Sub ProcessMaxCount()
        Do While Me.List.Count > pMaxCount
            Me.List.RemoveAt(0)
        Loop
    End Sub

    Protected Sub CheckSourceTypes()
        If pSourceTypes.Count = 0 Then
            Throw New System.ApplicationException("Non sono stati specificate le possibili sorgenti degli eventi tramite SourceTypes")
        End If
    End Sub

#End Region

#Region " Eventi Of List "

    Public Event ItemAdded(ByVal source As Object, ByVal e As ItemEventArgs)
    Public Event ItemRemoved(ByVal source As Object, ByVal e As ItemEventArgs)
    Public Event ItemsClear(ByVal source As Object, ByVal e As System.EventArgs)

    Protected Sub OnInsertSync(ByVal index As Integer, ByVal value As Object)
        CType(value, EventsLogItem).ContainerEventsLog = Me
        RaiseEvent ItemAdded(Me, New ItemEventArgs(index, value))
    End Sub
    Private Delegate Sub OnInsertDelegate(ByVal index As Integer, ByVal value As Object)
    Private OnInsertMarshaller As OnInsertDelegate = AddressOf OnInsertSync
    Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As Object)
        If IsSynchronized AndAlso pSynchronizingForm.InvokeRequired Then
            pSynchronizingForm.BeginInvoke(OnInsertMarshaller, index, value)
        Else
            OnInsertSync(index, value)
        End If
    End Sub
    Protected Sub OnRemoveSync(ByVal index As Integer, ByVal value As Object)
        CType(value, EventsLogItem).ContainerEventsLog = Nothing
        RaiseEvent ItemRemoved(Me, New ItemEventArgs(index, value))

    End Sub
    Private Delegate Sub OnRemoveDelegate(ByVal index As Integer, ByVal value As Object)
    Private OnRemoveMarshaller As OnRemoveDelegate = AddressOf Me.OnRemoveSync
    Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As Object)
        If IsSynchronized AndAlso pSynchronizingForm.InvokeRequired Then
            pSynchronizingForm.BeginInvoke(OnRemoveMarshaller, index, value)
        Else
            Me.OnRemoveSync(index, value)
        End If
    End Sub
    Protected Overrides Sub OnSet(ByVal index As Integer, _
                                  ByVal oldValue As Object, _
                                  ByVal newValue As Object)
        CType(oldValue, EventsLogItem).ContainerEventsLog = Nothing
        CType(newValue, EventsLogItem).ContainerEventsLog = Me

    End Sub
    Protected Overrides Sub OnValidate(ByVal value As Object)
        CheckSourceTypes()
        If Not GetType(EventsLogItem).IsAssignableFrom(value.GetType()) Then
            Throw New ArgumentException("value must be of type ZENMEFEN.EventsLogItem.", "value")
        End If
    End Sub
    Protected Sub OnclearSync()
        RaiseEvent ItemsClear(Me, New System.EventArgs)
    End Sub
    Private Delegate Sub OnClearDelegate()
    Private OnClearMarshaller As OnClearDelegate = AddressOf Me.OnclearSync
    Protected Overrides Sub OnClear()
        If IsSynchronized AndAlso pSynchronizingForm.InvokeRequired Then
            pSynchronizingForm.BeginInvoke(OnClearMarshaller)
        Else
            OnclearSync()
        End If
    End Sub
#End Region

#Region " Dichiarazione Variabili "
    Protected Friend pSourceTypes As New Specialized.StringCollection
    Protected pMaxCount As Integer = 100
    Protected pThreadSync As String = ""
    Protected pDebugRecord As Boolean = False
    Protected pSynchronizingForm As Form = Nothing
  Protected pSyncLock As Boolean = False
#End Region
  Public Sub New()
    pSyncLock = True
  End Sub
  Public Sub New(ByVal SynchronizingForm As Form, ByVal [SyncLock] As Boolean)
    pSynchronizingForm = SynchronizingForm
    pSyncLock = [SyncLock]
  End Sub

  Public Property [SyncLock]() As Boolean
    Get
      Return pSyncLock
    End Get
    Set(ByVal value As Boolean)
      pSyncLock = value
    End Set
  End Property

  Public Property SynchronizingForm() As Form
        Get
            Return pSynchronizingForm
        End Get
        Set(ByVal value As Form)
            pSynchronizingForm = value
        End Set
    End Property

  Public ReadOnly Property IsSynchronized() As Boolean
    Get
      Return pSynchronizingForm IsNot Nothing
    End Get
  End Property


#Region " Eventi Of EventsLog "
  ''' <summary>
  ''' Carica nel combo i Source Type
  ''' </summary>
  ''' <param name="Combo">Combo in cui caricare i tipi sorgenti</param>
  ''' <param name="ClearBeforeFill">Indica se effetture una cancellazione degli items del combo prima di caricare i valori da SourceTypes</param>
  Public Sub FillSourceTypes(ByVal Combo As ComboBox, Optional ByVal ClearBeforeFill As Boolean = True)
    If ClearBeforeFill Then Combo.Items.Clear()
    Dim i As Integer
    Dim item As IDText(Of Integer)
    For i = 0 To SourceTypes.Count - 1
      item = New IDText(Of Integer)(i, SourceTypes.Item(i))
      Combo.Items.Add(item)
    Next
  End Sub

  Public Property DebugRecord() As Boolean
    Get
      If pSyncLock Then
        SyncLock pThreadSync
          Return pDebugRecord
        End SyncLock
      Else
        Return pDebugRecord
      End If
    End Get
    Set(ByVal value As Boolean)
      If pSyncLock Then
        SyncLock pThreadSync
          pDebugRecord = value
        End SyncLock
      Else
        pDebugRecord = value
      End If
    End Set
  End Property
    ''' <remarks>
    ''' Rappresenta i tipi sorgenti selezionabili per l'evento di errore
    ''' </remarks>
    ''' <example>
    ''' <code>
    ''' Di seguito un esempio di utilizzo.
    ''' Using EvLogApp As New ZENMEFEN.EventsLog
    '''    EvLogApp.SourceTypes.Add("Task")
    '''    EvLogApp.SourceTypes.Add("Interfaccia DB")
    '''    EvLogApp.SourceTypes.Add("Report Engine")
    '''    EvLogApp.SourceTypes.Add("Pda Library")
    '''    EvLogApp.MaxCount = 300
    '''    EvLogApp.DebugRecord = True
    '''    EvLogApp.Save("EventLog.evl")
    '''  End Using
    ''' </code>
    ''' </example>
    Public ReadOnly Property SourceTypes() As Specialized.StringCollection
        Get
            Return pSourceTypes
        End Get
    End Property

    Public Function GetSourceName(ByVal Index As Integer) As String
        If Index <= pSourceTypes.Count - 1 AndAlso Index >= 0 Then
            Return pSourceTypes(Index)
        Else
            Throw New ArgumentOutOfRangeException("Index", "Indice non compreso in un tipo sorgente valida")
        End If
    End Function

    Public Function GetSourceName(ByVal Index As Integer, ByVal DefaultName As String) As String
        If Index <= pSourceTypes.Count - 1 AndAlso Index >= 0 Then
            Return pSourceTypes(Index)
        ElseIf Not DefaultName Is Nothing Then
            Return DefaultName
        Else
            Throw New ArgumentOutOfRangeException("Index", "Indice non compreso in un tipo sorgente valida")
        End If
    End Function

  ''' <remarks>
  ''' Numero massimo di eventi memorizzati nel container evento, quando questo lismite viene superato l'evento più vecchio viene cancellato dal container
  ''' </remarks>
  ''' <example>
  ''' <code>
  ''' Impostiamo che il massimo di eventi memorizzati nel container sia 100.
  ''' EvLogApp.MaxCount = 100
  ''' </code>
  ''' </example>
  Public Property MaxCount() As Integer
    Get
      If pSyncLock Then
        SyncLock pThreadSync
          Return pMaxCount
        End SyncLock
      Else
        Return pMaxCount
      End If
    End Get
    Set(ByVal value As Integer)
      If pSyncLock Then
        SyncLock pThreadSync
          pMaxCount = value
        End SyncLock
      Else
        pMaxCount = value
      End If
    End Set
  End Property

  ''' <summary>
  ''' Restituisce l'elemento posizionato all'indice specificato
  ''' </summary>
  ''' <param name="index">Indice all'interno della lista degli evetni logg</param>
  Default Public ReadOnly Property Item(ByVal index As Integer) As EventsLogItem
    Get
      If pSyncLock Then
        SyncLock pThreadSync
          Return CType(List.Item(index), EventsLogItem)
        End SyncLock
      Else
        Return CType(List.Item(index), EventsLogItem)
      End If
    End Get
  End Property

  Public ReadOnly Property ItemNonLocked(ByVal index As Integer) As EventsLogItem
    Get
      Return CType(List.Item(index), EventsLogItem)
    End Get
  End Property

  Public ReadOnly Property ThreadSync() As String
    Get
      Return pThreadSync
    End Get
  End Property


#Region " Operazioni Sulle Risorse "
  ''' Aggiunge un testo evento logg al tipo di evento sorgente specificato, mantenendo la tipizzazione globale all'errore Information
  Public Function Add(ByVal Text As String) As Integer
    Return Add(Text, EventsLog.EventType.Information, 0, Nothing)
  End Function
  Public Function Add(ByVal Text As String, ByVal EventType As EventsLog.EventType) As Integer
    Return Add(Text, EventType, 0, Nothing)
  End Function
  Public Function Add(ByVal Text As String, ByVal EventType As EventsLog.EventType, ByVal SourceIndex As Integer) As Integer
    Return Add(Text, EventType, SourceIndex, Nothing)
  End Function
  Public Function Add(ByVal Text As String, ByVal EventType As EventsLog.EventType, ByVal SourceIndex As Integer, ByVal Details As String) As Integer
    Return Add(New EventsLogItem(Text, EventType, SourceIndex, Details))
  End Function
  ''' Aggiunge l'evento specificato al container, mantenendo controllato il numero massimo di eventi richiesto (MaxCount). Questo metodo permette inoltra di controllare
  ''' l'inserimento degli eventi di Debug attivabile tramite la variabile di classe DebugRecord
  Public Function Add(ByVal value As EventsLogItem) As Integer
    If pSyncLock Then
      SyncLock pThreadSync
        If value.Type <> EventType.Debug OrElse pDebugRecord Then
          Dim i As Integer = List.Add(value)
          Me.ProcessMaxCount()
          Return i
        Else
          Return -1
        End If
      End SyncLock
    Else
      If value.Type <> EventType.Debug OrElse pDebugRecord Then
        Dim i As Integer = List.Add(value)
        Me.ProcessMaxCount()
        Return i
      Else
        Return -1
      End If
    End If
  End Function
  ''' <remarks>
  ''' Tipi di evento logg disponibili
  ''' </remarks>
    Public Enum EventType
        Debug = 0
        Information = 1
        Warning = 2
        Critical = 3
        Start = 4
        [Stop] = 5
        AllOk = 6
        Add = 7
        Remove = 8
        Cancel = 9
        Lock = 10
        Hint = 11
        Print = 12
        Refresh = 13
        Save = 14
        Shutdown = 15
        Synchronization = 16
        Terminal = 17
        Custom = 255
    End Enum

  ''' <exclude />
  Public Function IndexOf(ByVal value As EventsLogItem) As Integer
    If pSyncLock Then
      SyncLock pThreadSync
        Return List.IndexOf(value)
      End SyncLock
    Else
      Return List.IndexOf(value)
    End If
  End Function
  ''' <exclude />
  Public Sub Insert(ByVal index As Integer, ByVal value As EventsLogItem)
    If pSyncLock Then
      SyncLock pThreadSync
        List.Insert(index, value)
      End SyncLock
    Else
      List.Insert(index, value)
    End If
  End Sub
  ''' <exclude />
  Public Sub Remove(ByVal value As EventsLogItem)
    If pSyncLock Then
      SyncLock pThreadSync
        List.Remove(value)
      End SyncLock
    Else
      List.Remove(value)
    End If
  End Sub
  ''' <exclude />
  Public Function Contains(ByVal value As EventsLogItem) As Boolean
    If pSyncLock Then
      SyncLock pThreadSync
        Return List.Contains(value)
      End SyncLock
    Else
      Return List.Contains(value)
    End If
  End Function

    ''' <remarks>
    ''' Serializza il container degli eventi su disco
    ''' </remarks>
    Public Sub Save(ByVal Filename As String)
        If pSyncLock Then
            SyncLock pThreadSync
                SHA.BinarySerialize(Filename, Me)
            End SyncLock
        Else
            SHA.BinarySerialize(Filename, Me)
        End If
    End Sub

  Public Shared Function Load(ByVal Filename As String, ByVal SynchronizingForm As Form, ByVal [SyncLock] As Boolean) As EventsLog
    Dim logg As EventsLog
    If System.IO.File.Exists(Filename) Then
      logg = CType(SHA.BinaryDeserialize(Filename), EventsLog)
    Else
      logg = New EventsLog
    End If
    logg.SynchronizingForm = SynchronizingForm
    logg.[SyncLock] = [SyncLock]
    Return logg
  End Function


    Public Shared Function Load(ByVal Filename As String, ByVal SynchronizingForm As Form, ByVal [SyncLock] As Boolean, ByRef IsInitRequested As Boolean) As EventsLog
        Dim logg As EventsLog
        If System.IO.File.Exists(Filename) Then
            IsInitRequested = False
            logg = CType(SHA.BinaryDeserialize(Filename), EventsLog)
        Else
            IsInitRequested = True
            logg = New EventsLog
        End If
        logg.SynchronizingForm = SynchronizingForm
        logg.[SyncLock] = [SyncLock]
        Return logg
    End Function

#End Region
#End Region

  Public Class ItemEventArgs
    Inherits System.EventArgs
    Public Index As Integer
    Public Ev As EventsLogItem
    Public Sub New(ByVal Index As Integer, ByVal Ev As EventsLogItem)
      Me.Index = Index
      Me.Ev = Ev
    End Sub
  End Class


End Class
