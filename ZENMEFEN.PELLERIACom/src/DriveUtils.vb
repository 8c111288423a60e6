Imports System.IO
Imports System.Management

''' <summary>
''' Argomenti degli eventi di inserimento e rimozione di un disco
''' </summary>
Public Class DriveMountEventArgs
    Inherits EventArgs
    Public Drive As DriveInfo

    Public Sub New(Drive As DriveInfo)
        Me.Drive = Drive
    End Sub
End Class

''' <summary>
''' Lista dischi
''' </summary>
Public Class DriveList

    Inherits System.Collections.ObjectModel.KeyedCollection(Of String, DriveInfo)

    ''' <summary>
    ''' Drives are keyed by DriveInfo.Name, the root path such as "C:\". Adding a second drive with
    ''' the same name throws.
    ''' </summary>
    Protected Overrides Function GetKeyForItem(ByVal item As DriveInfo) As String
        Return item.Name
    End Function
End Class

''' <summary>
''' Controlla inserimento e rimozione dischi
''' </summary>
Public Class DrivesMonitor
    Implements IDisposable
    ''' <summary>
    ''' Evento sollevato all'inserimento di un disco
    ''' </summary>
    Public Event DriveMounted(ByVal sender As Object, ByVal e As DriveMountEventArgs)
    ''' <summary>
    ''' Evento sollevato alla rimozione di un disco
    ''' </summary>
    Public Event DriveUnmounted(ByVal sender As Object, ByVal e As DriveMountEventArgs)
    ''' <summary>
    ''' Watcher inserimento dischi
    ''' </summary>
    Private WithEvents MountWatcher As ManagementEventWatcher
    ''' <summary>
    ''' Watcher rimozione dischi
    ''' </summary>
    Private WithEvents UnmountWatcher As ManagementEventWatcher

    ''' <summary>
    ''' Lets BeginInvoke post ReloadDrivesList to the SynchroControl thread with its argument.
    ''' </summary>
    Private Delegate Sub ReloadDrivesListDelegate(ByVal RaiseEvents As Boolean)
    Private ReloadDrivesListMarshaller As ReloadDrivesListDelegate = AddressOf ReloadDrivesList

    ''' <summary>
    ''' Creazione collegamenti ad eventi WMI
    ''' </summary>
    ''' <param name="SynchroControl">Controllo da utilizzare per invocare gli eventi</param>
    Public Sub New(Optional ByVal SynchroControl As Control = Nothing)
        pSynchroControl = SynchroControl
        ' Takes the starting list without raising events, so drives already present are not
        ' reported as mounted.
        ReloadDrivesList(False)

        ' Watchers start only after the starting list exists, so the first WMI event is compared
        ' against real data.
        Active = True
    End Sub
    ''' <summary>
    ''' Abilita riconoscimento dischi
    ''' </summary>
    Private pActive As Boolean
    ''' <summary>
    ''' Controllo da utilizzare per la sincronizzazione degli eventi (può essere Nothing)
    ''' </summary>
    Private pSynchroControl As Control
    Public Property SynchroControl As Control
        Get
            Return pSynchroControl
        End Get
        Set(value As Control)
            pSynchroControl = value
        End Set
    End Property
    ''' <summary>
    ''' Lock per aggiornare lista
    ''' </summary>
    Private LastDrivesLock As String = ""
    Private LastDrives As New DriveList
    ''' <summary>
    ''' Controlla lista dischi ed implementa eventuali cambiamenti di stato
    ''' </summary>
    Private Sub ReloadDrivesList(ByVal RaiseEvents As Boolean)
        ' WMI events arrive on a worker thread. With a control, the call is reposted to its thread
        ' and returns at once, so DriveMounted and DriveUnmounted are raised on the UI thread.
        If pSynchroControl IsNot Nothing Then
            If pSynchroControl.InvokeRequired Then
                pSynchroControl.BeginInvoke(ReloadDrivesListMarshaller, RaiseEvents)
                Exit Sub
            End If
        End If

        Dim NewDrives As DriveList
        Try
            NewDrives = New DriveList
            For Each Drive As DriveInfo In My.Computer.FileSystem.Drives
                NewDrives.Add(Drive)
            Next
            ' Both watchers can call in at the same moment, so the compare and update of
            ' LastDrives is done under the lock.
            SyncLock LastDrivesLock
                For Each Drive As DriveInfo In NewDrives
                    If Not LastDrives.Contains(Drive.Name) Then
                        'Dispositivo inserito
                        If RaiseEvents Then
                            RaiseEvent DriveMounted(Me, New DriveMountEventArgs(Drive))
                        End If
                        LastDrives.Add(Drive)
                    End If
                Next

                ' ToList takes a copy because LastDrives is changed inside the loop.
                For Each Drive As DriveInfo In LastDrives.ToList()
                    If Not NewDrives.Contains(Drive.Name) Then
                        'Dispositivo rimosso
                        If RaiseEvents Then RaiseEvent DriveUnmounted(Me, New DriveMountEventArgs(Drive))
                        LastDrives.Remove(Drive.Name)
                    End If
                Next
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The event data is not used. Each event rescans every drive, so one event can raise both
    ''' mounts and unmounts.
    ''' </summary>
    Private Sub MountWatcher_EventArrived(ByVal sender As Object, ByVal e As System.Management.EventArrivedEventArgs) Handles MountWatcher.EventArrived
        ReloadDrivesList(True)
    End Sub
    Private Sub UnmountWatcher_EventArrived(ByVal sender As Object, ByVal e As System.Management.EventArrivedEventArgs) Handles UnmountWatcher.EventArrived
        ReloadDrivesList(True)
    End Sub

    Public Property Active As Boolean
        Get
            Return pActive
        End Get
        Set(ByVal value As Boolean)
            ' Setting the same value again does nothing, so watchers are never created twice.
            If value <> pActive Then
                If value Then
                    'Collega watcher
                    Try
                    If MountWatcher IsNot Nothing Then MountWatcher.Dispose()
                    Dim Query As New WqlEventQuery()
                    ' WITHIN 1 makes WMI poll about once a second, so events can arrive up to a
                    ' second late.
                    Query.QueryString = "SELECT * FROM __InstanceCreationEvent WITHIN 1 " &
                        "WHERE TargetInstance isa ""Win32_LogicalDisk"""
                    MountWatcher = New ManagementEventWatcher(Query)
                    MountWatcher.Start()
                    If UnmountWatcher IsNot Nothing Then UnmountWatcher.Dispose()
                    Query = New WqlEventQuery()
                    Query.QueryString = "SELECT * FROM __InstanceDeletionEvent WITHIN 1 " &
                        "WHERE TargetInstance isa ""Win32_LogicalDisk"""
                    UnmountWatcher = New ManagementEventWatcher(Query)
                    UnmountWatcher.Start()
                    Catch ex As Exception
                        ' Without WMI events (Mono) the monitor stays off; pen drives are read from the toolbar button.
                        AddLog(EventType.Warning, "Monitor unità rimovibili non disponibile: " & ex.Message)
                        Return
                    End Try
                Else
                    'Scollega watcher
                    MountWatcher.Stop()
                    MountWatcher.Dispose()
                    MountWatcher = Nothing
                    UnmountWatcher.Stop()
                    UnmountWatcher.Dispose()
                    UnmountWatcher = Nothing
                End If
                ' If a watcher fails to start, pActive stays unchanged.
                pActive = value
            End If
        End Set
    End Property


#Region "IDisposable Support"
    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the first Dispose stops the watchers. Later calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                Active = False
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
