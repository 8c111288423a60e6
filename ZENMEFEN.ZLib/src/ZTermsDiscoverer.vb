Imports ZENMEFEN.SHA

''' <summary>
''' Classe per la scoperta dei terminali nella rete locale.
''' Creare un'istanza della classe e poi avviare la discovery con il metodo Discover
''' oppure StartDiscover e seguire il processo di identificazione dei terminali con i giusti eventi
''' </summary>
Public Class ZTermsDiscoverer
    Implements IDisposable

    Private pPort As Integer
    Private pTimeoutMSec As Integer

    Private WithEvents Thread As DiscovererThread
    Private SynchroForm As Form
    Private pDevices As New Generic.List(Of System.Net.IPEndPoint)

#Region " Events declaration "
    Public Event DiscoveringStart(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event DeviceFound(ByVal sender As Object, ByVal e As DeviceFoundEventArgs)
    Public Event DiscoveringEnd(ByVal sender As Object, ByVal e As System.EventArgs)
#End Region

    ''' <summary>
    ''' Each marshaller points back to its own On method, so when BeginInvoke runs it on the
    ''' form thread InvokeRequired is false and the event is raised there.
    ''' </summary>
    Public Delegate Sub OnDiscoveringStartDelegate()
    Public OnDiscoveringStartMarshaller As New OnDiscoveringStartDelegate(AddressOf OnDiscoveringStart)
    Public Delegate Sub OnDevicefoundDelegate(ByVal EndPoint As System.Net.IPEndPoint)
    Public OnDeviceFoundMarshaller As New OnDevicefoundDelegate(AddressOf OnDeviceFound)
    Public Delegate Sub OnDiscoveringEndDelegate()
    Public OnDiscoveringEndMarshaller As New OnDiscoveringEndDelegate(AddressOf OnDiscoveringEnd)

    ''' <summary>
    ''' Crea un nuovo oggetto per la scoperta dei terminali
    ''' </summary>
    ''' <param name="SynchroForm">Form utilizzata per sincronizzare le chrimate agli eventi con il thread della form</param>
    Public Sub New(Optional ByVal SynchroForm As Form = Nothing, Optional ByVal Port As Integer = ZTermUDP.StandardPort)
        pPort = Port
        Me.SynchroForm = SynchroForm
    End Sub


    Protected Friend Sub OnDiscoveringStart()
        ' Without a form, or when already on its thread, the event is raised on the calling
        ' thread, which for DeviceFound and DiscoveringEnd can be the discovery thread.
        ' BeginInvoke does not wait, so handlers may run after the worker has moved on.
        If Not SynchroForm Is Nothing AndAlso SynchroForm.InvokeRequired Then
            SynchroForm.BeginInvoke(OnDiscoveringStartMarshaller)
        Else
            RaiseEvent DiscoveringStart(Me, New System.EventArgs())
        End If
    End Sub
    Protected Friend Sub OnDeviceFound(ByVal EndPoint As System.Net.IPEndPoint)
        If Not SynchroForm Is Nothing AndAlso SynchroForm.InvokeRequired Then
            SynchroForm.BeginInvoke(OnDeviceFoundMarshaller, EndPoint)
        Else
            RaiseEvent DeviceFound(Me, New DeviceFoundEventArgs(EndPoint))
        End If
    End Sub
    Protected Friend Sub OnDiscoveringEnd()
        If Not SynchroForm Is Nothing AndAlso SynchroForm.InvokeRequired Then
            SynchroForm.BeginInvoke(OnDiscoveringEndMarshaller)
        Else
            RaiseEvent DiscoveringEnd(Me, New System.EventArgs())
        End If
    End Sub

    Public Sub StartDiscover(Optional ByVal TimeoutMSec As Integer = 3000)
        ' A run still in progress is stopped before its thread object is replaced. The
        ' WithEvents field then handles ThreadEnd only for the new instance.
        If Not Thread Is Nothing AndAlso Thread.IsRunning Then
            Thread.Stop(3000)
        End If

        ' Each run gets a new list, so a list returned earlier by Discover or Devices is not
        ' cleared by the new run.
        pDevices = New Generic.List(Of System.Net.IPEndPoint)
        Thread = New DiscovererThread(Me, Port, pDevices)

        pTimeoutMSec = TimeoutMSec
        ' DiscoveringStart is raised before the thread starts, so it comes ahead of any
        ' DeviceFound.
        OnDiscoveringStart()
        Thread.Start(TimeoutMSec)
    End Sub

    ''' <summary>
    ''' Fa partire il thred per la scoperta degli endpoint
    ''' </summary>
    Public Function Discover(Optional ByVal TimeoutMSec As Integer = 3000) As Generic.List(Of System.Net.IPEndPoint)
        ' This blocks, polling every 100 ms, until the thread has stopped and reports
        ' OperationCompleted. When called on the form's thread, events queued with BeginInvoke
        ' run only after this returns.
        StartDiscover(TimeoutMSec)
        Do
            Threading.Thread.Sleep(100)
        Loop While Thread Is Nothing OrElse Thread.IsRunning OrElse Not Thread.OperationCompleted
        Return pDevices
    End Function

    ''' <summary>
    ''' Legge l'elenco dei dispositivi scoperti
    ''' </summary>
    Public ReadOnly Property Devices() As Generic.List(Of System.Net.IPEndPoint)
        Get
            ' The list is handed to the running thread, so reading it mid-run is refused.
            If Not Thread Is Nothing AndAlso Thread.IsRunning Then
                Throw New ApplicationException("Cannot get devices while discovering in progress!")
            End If
            Return pDevices
        End Get
    End Property

    ''' <summary>
    ''' Legge il timeout di discovery in millisecondi.
    ''' </summary>
    Public ReadOnly Property TimeoutMSec() As Integer
        Get
            Return pTimeoutMSec
        End Get
    End Property

    Public ReadOnly Property Port() As Integer
        Get
            Return pPort
        End Get
    End Property

#Region " IDisposable Support "
    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If Not Thread Is Nothing AndAlso Thread.IsRunning Then
                    Thread.Stop(3000)
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(ByVal disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Private Sub Thread_ThreadEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Thread.ThreadEnd
        OnDiscoveringEnd()
    End Sub
End Class
