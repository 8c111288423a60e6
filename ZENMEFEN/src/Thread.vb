Imports System.Threading
Imports System.Windows.Forms

Partial Public Class ThreadBase

    ''' <summary>
    ''' The worker thread object. Each Start replaces it, so a reference taken before Start points
    ''' to the old thread.
    ''' </summary>
    Public pThread As System.Threading.Thread
#Region "Token"
    Private TokenSource As CancellationTokenSource
    Friend Token As CancellationToken
#End Region

#Region "Constructors"
    'Base constructor used to initialize objects
    Protected Sub New()
        TokenSource = New CancellationTokenSource
        Token = TokenSource.Token
        ' A thread exists from construction so constructors and setters have one to configure; the
        ' p fields carry those settings to the threads Start creates later.
        pThread = New System.Threading.Thread(AddressOf MainThreadProc)
    End Sub

    'Protected constructors that initialize sync only and priority only
    Protected Sub New(ByVal SynchronizingForm As Form)
        Me.New()
        Me.SynchronizingForm = SynchronizingForm
    End Sub

    Protected Sub New(ByVal ThreadPriority As ThreadPriority)
        Me.New()
        pThreadPriority = ThreadPriority
        pThread.Priority = ThreadPriority
    End Sub

    Protected Sub New(ByVal ThreadPriority As ThreadPriority, ByVal IsBackground As Boolean)
        Me.New()
        pThreadPriority = ThreadPriority
        pThread.Priority = ThreadPriority
        pThreadBackground = IsBackground
        pThread.IsBackground = IsBackground
    End Sub

    'Complete constructor with extended parameters
    Protected Sub New(ByVal ThreadPriority As ThreadPriority, ByVal IsBackground As Boolean, ByVal SynchronizingForm As Form)
        Me.New()
        pThreadPriority = ThreadPriority
        pThread.Priority = ThreadPriority
        pThreadBackground = IsBackground
        pThread.IsBackground = IsBackground
        Me.SynchronizingForm = SynchronizingForm
    End Sub

    'Default contructor that initializes external thread proc
    Public Sub New(ByVal ExtThreadProc As ThreadProcDelegate, Optional ByVal ThreadPriority As ThreadPriority = ThreadPriority.Normal, Optional ByVal IsBackground As Boolean = True, Optional ByVal SynchronizingForm As Form = Nothing)
        Me.New()
        pThreadPriority = ThreadPriority
        pThread.Priority = ThreadPriority
        pThreadBackground = IsBackground
        pThread.IsBackground = IsBackground
        Me.ExtThreadProc = ExtThreadProc
        Me.SynchronizingForm = SynchronizingForm
    End Sub
#End Region

#Region "Start/Stop methods"
    'Create a new thread with defined priority starts it
    Protected Overridable Sub CreateNewThread()
        ' Cleared so a Stop request left from the previous run does not end the new run at once.
        EndRequest = False
        ' A Thread object can be started only once, so every Start builds a fresh one.
        pThread = New System.Threading.Thread(AddressOf MainThreadProc)
        pThread.Priority = pThreadPriority
        pThread.IsBackground = pThreadBackground
    End Sub

    Public Overridable Sub Start()
        CreateNewThread()
        pThread.Start()
    End Sub

    Public Overridable Sub Start(ByVal Priority As ThreadPriority)
        CreateNewThread()
        ' This priority applies to this run only. pThreadPriority is unchanged, so a later Start()
        ' goes back to the stored priority.
        pThread.Priority = Priority
        pThread.Start()
    End Sub

    Public Overridable Sub Start(ByVal Priority As ThreadPriority, ByVal IsBackground As Boolean)
        CreateNewThread()
        pThread.Priority = Priority
        pThread.IsBackground = IsBackground
        pThread.Start()
    End Sub

    '**************************************
    '               STOP
    '**************************************
    Public Overridable Sub [Stop]()
        ' Zero means wait for the worker with no time limit.
        OnStop(0)
    End Sub

    Public Overridable Sub [Stop](ByVal msTimeout As Integer)
        OnStop(msTimeout)
    End Sub

    Public Overridable Sub Abort()
        OnAbort()
    End Sub

#End Region

#Region "Thread proc"
    'Delegate for the external thread proc
    Public Delegate Sub ThreadProcDelegate()

    'Storege for external thread proc if defined
    Public Property ExtThreadProc As ThreadProcDelegate


    'Main thread proc containing common elements that manages thread lifetime and calls Thread Proc
    Private Sub MainThreadProc()

        ' IsRunning turns True only when the worker reaches this line, not when Start returns.
        pRunning = True

        'try block to catch exceptions
        Try

            'if synchronized we need to marshal start event call to synchronizing thread
            Dim startForm As Form = pSynchronizingForm
            If startForm IsNot Nothing Then
                ' Invoke blocks the worker until the ThreadStart handlers have finished on the
                ' form's thread, so work never begins before them.
                startForm.Invoke(ThreadStartMarshaler)
            Else 'else call it synchrnonously
                OnThreadStart()
            End If

            'Call external or Threadproc
            If ExtThreadProc IsNot Nothing Then
                ' When ExtThreadProc is set it takes the place of ThreadProc.
                ExtThreadProc.Invoke()
            Else
                ThreadProc()
            End If

        Catch ex As Exception
            'if synchronized we need to marshal exception call to synchronizing thread asyncrhonously
            Dim exForm As Form = pSynchronizingForm
            If exForm IsNot Nothing Then
                ' BeginInvoke lets the worker finish without waiting for the UI. The exception
                ' call is queued before the end call, so ThreadException always comes before
                ' ThreadEnd. An Abort also arrives here as ThreadAbortException.
                exForm.BeginInvoke(ThreadExceptionMarshaler, ex)
            Else 'else call exception handler synchrnonously
                OnThreadException(ex)
            End If
        Finally
            ' Cleared before ThreadEnd is raised, so its handlers see IsRunning as False.
            pRunning = False
            'if synchronized we need to marshal end call to synchronizing thread asyncrhonously
            Dim endForm As Form = pSynchronizingForm
            If endForm IsNot Nothing Then
                endForm.BeginInvoke(ThreadEndMarshaler)
            Else 'else call end handler synchrnonously
                OnThreadEnd()
            End If
        End Try
    End Sub
#End Region

#Region "Thread state properties"
    'Nested classes

    Public NotInheritable Class ThreadWorkNotifyEventArgs
        Inherits EventArgs

        Public WorkDone As Object

        Sub New(ByVal WorkDone As Object)
            Me.WorkDone = WorkDone
        End Sub
    End Class

    Public Class ExceptionEventArgs
        Inherits EventArgs

        Public Exception As Exception

        Sub New(ByVal Exception As Exception)
            Me.Exception = Exception
        End Sub
    End Class

    'Methods to marshal events reporting back to synchronizing thread
    Protected Friend Overloads Sub WorkNotify(ByRef WorkDone As Object, Optional ByVal WaitReply As Boolean = False)
        ' With WaitReply the worker blocks until the handler has run, then gets the reply back in
        ' WorkDone. Without it WorkDone is left unchanged and any reply is lost. With no form the
        ' handler runs on the worker and the reply is always returned.
        Dim notifyForm As Form = pSynchronizingForm
        If notifyForm IsNot Nothing Then
            Dim params() As Object = {WorkDone}
            If WaitReply Then
                'if wait reply we call synchronously and we wait for reply
                notifyForm.Invoke(ThreadWorkNotifyMarshaler, params)
                ' Invoke writes the ByRef argument back into the params array, so the reply is
                ' read from there.
                WorkDone = params(0)
            Else
                'else we call asynchronosly and reply is undefined (will be the same as original WorkParams)
                notifyForm.BeginInvoke(ThreadWorkNotifyMarshaler, params)
            End If
        Else
            OnWorkNotify(WorkDone)
        End If
    End Sub

    'Marshaled delegates
    Protected Delegate Sub SubWithoutParamsDelegate()
    Protected ThreadStartMarshaler As SubWithoutParamsDelegate = AddressOf OnThreadStart
    Protected ThreadEndMarshaler As SubWithoutParamsDelegate = AddressOf OnThreadEnd
    Protected Delegate Sub SubByRefObjectDelegate(ByRef Obj As Object)
    Protected ThreadWorkNotifyMarshaler As SubByRefObjectDelegate = AddressOf OnWorkNotify
    Protected Delegate Sub SubObjectDelegate(ByVal Obj As Object)
    Protected Delegate Sub SubExceptionDelegate(ByVal Ex As Exception)
    Protected ThreadExceptionMarshaler As SubExceptionDelegate = AddressOf OnThreadException

    ''' <summary>
    ''' WithEvents wires the FormClosed handler below to whichever form is assigned.
    ''' </summary>
    Protected WithEvents pSynchronizingForm As Form
#End Region

#Region "Thread setup"
    ''' <summary>
    ''' Integer because Interlocked has no Boolean overload; 1 means an end was requested.
    ''' </summary>
    Private pEndRequest As Integer = 0
    Private pThreadPriority As ThreadPriority = ThreadPriority.Normal
    Private pThreadBackground As Boolean = True
    Private pRunning As Boolean = False

    'Thread settings callable by synchronoizing thread

    Public Property Priority As ThreadPriority
        Get
            Return pThreadPriority
        End Get
        Set(ByVal value As ThreadPriority)
            pThreadPriority = value
            If pThread IsNot Nothing AndAlso (pThread.ThreadState And System.Threading.ThreadState.Stopped) = 0 AndAlso pThread.Priority <> value Then
                pThread.Priority = value
            End If
        End Set
    End Property

    Public Property IsBackground As Boolean
        Get
            Return pThreadBackground
        End Get
        Set(ByVal value As Boolean)
            pThreadBackground = value
            If pThread IsNot Nothing AndAlso (pThread.ThreadState And System.Threading.ThreadState.Stopped) = 0 AndAlso pThread.IsBackground <> value Then
                pThread.IsBackground = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stop only raises this flag. The work proc has to check it and return for Stop to finish
    ''' without an abort.
    ''' </summary>
    Public Property EndRequest As Boolean
        Get
            ' Swaps 1 for 1, so the value is read atomically and never changed.
            Return Interlocked.CompareExchange(pEndRequest, 1, 1) = 1
        End Get
        Set(ByVal value As Boolean)
            If value Then
                ' Each branch writes only when the value differs, so setting the current value
                ' does nothing.
                Interlocked.CompareExchange(pEndRequest, 1, 0)
            Else
                Interlocked.CompareExchange(pEndRequest, 0, 1)
            End If
        End Set
    End Property
#End Region

#Region "Thread properties"
    'Get or set if to use synchronization
    Public Property SynchronizingForm As Form
        Get
            Return pSynchronizingForm
        End Get
        Set(ByVal value As Form)
            pSynchronizingForm = value
        End Set
    End Property

    'Get if the thread is synchronized
    Public ReadOnly Property IsSynchronized As Boolean
        Get
            ' Becomes False once the form closes. After that, events run on the worker thread.
            Return (pSynchronizingForm IsNot Nothing)
        End Get
    End Property

    'Get if the thread is running
    Public ReadOnly Property IsRunning As Boolean
        Get
            Return pRunning
        End Get
    End Property

    Public Overridable Function Wait(ByVal msTimeout As Integer, Optional ByVal ThrowTimeoutException As Boolean = False, Optional ByVal DoEventsWhileWaiting As Boolean = False) As Boolean
        ' Returns True at once if the worker is not running. The deadline is checked only after
        ' each 100 ms join, so a wait can run about 100 ms past msTimeout, and a zero timeout
        ' still waits one join.
        Dim EndTime As Date = Now().AddMilliseconds(msTimeout)
        Dim Timeout As Boolean = False
        If IsRunning Then
            While Not pThread.Join(100) OrElse IsRunning
                'while thread is waiting
                'give it a little bit to process event handling
                If DoEventsWhileWaiting Then
                    ' When called on the form's thread, this lets calls the worker has queued
                    ' there run during the wait.
                    Application.DoEvents()
                End If
                If Now() >= EndTime Then
                    Timeout = True
                    Exit While
                End If
            End While
        End If
        If Not Timeout Then
            Return True
        Else
            If ThrowTimeoutException Then
                Throw New TimeoutException(String.Format("Thread did not complete after timeout of {0} mSec", msTimeout))
            Else
                Return False
            End If
        End If
    End Function
#End Region

#Region "Virtual Event Handlers"
    'Method that can be overridden in child classes and run in synchronized threads which is what you alway want
    'Virtual event handlers protected to prevent general classes using them
    Protected Overridable Sub OnStop(ByVal msTimeout As Integer)
        ' Blocks the caller until the worker returns, with no limit.
        If msTimeout = 0 Then
            EndRequest = True
            If pRunning = True Then
                Dim syncForm As Form = pSynchronizingForm
                If syncForm IsNot Nothing AndAlso Not syncForm.InvokeRequired Then
                    While Not pThread.Join(100)
                        Application.DoEvents()
                    End While
                Else
                    pThread.Join()
                End If
            End If
        Else
            EndRequest = True
            If pRunning = True Then
                If Not pThread.Join(msTimeout) Then
                    ' The worker did not end within msTimeout, so it is forced to stop.
                    pThread.Abort()
                End If
            End If
        End If
    End Sub

    Protected Overridable Sub OnAbort()
        pThread.Abort()
    End Sub

    Protected Overridable Sub OnThreadStart()
        RaiseEvent ThreadStart(Me, New EventArgs)
    End Sub

    Protected Overridable Sub OnThreadEnd()
        RaiseEvent ThreadEnd(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' A handler replies by assigning e.WorkDone, which is copied back to the caller.
    ''' </summary>
    Protected Overridable Sub OnWorkNotify(ByRef WorkDone As Object)
        'create the event argument to raise the event with reference to variables shared with the sender thread
        Dim e As New ThreadWorkNotifyEventArgs(WorkDone)
        'Raise the event that WILL use the shared variables to report things back to host app and put back into them the reply
        RaiseEvent ThreadWorkNotify(Me, e)
        'Before exit get back the reply from the event argument
        WorkDone = e.WorkDone
    End Sub

    Protected Overridable Sub OnThreadException(ByVal Ex As Exception)
        RaiseEvent ThreadException(Me, New ExceptionEventArgs(Ex))
    End Sub

#End Region

#Region "Form Detection"
    'Detect if the synchronizing form is closing 
    Private Sub pSynchronizingForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles pSynchronizingForm.FormClosed
        ' From here on, events are raised directly on the worker thread instead of through the
        ' closed form.
        pSynchronizingForm = Nothing
    End Sub
#End Region


#Region "Events"
    'Events for thread information that may or may not be synchronized

    Public Event ThreadStart(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ThreadEnd(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ThreadWorkNotify(ByVal sender As Object, ByVal e As ThreadWorkNotifyEventArgs)
    Public Event ThreadException(ByVal sender As Object, ByVal e As ExceptionEventArgs)

#End Region

End Class
