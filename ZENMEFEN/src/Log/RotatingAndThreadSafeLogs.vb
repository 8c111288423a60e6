Imports ZENMEFEN.Log.ThreadSafe
Imports System.Threading
Imports System.Collections.Concurrent
Imports ZENMEFEN.Concurrency

Namespace Log
    ''' <summary>
    ''' Log file based on a rotating log file namecheme: the file name if changed every day by inserting the current day date between the
    ''' file name and the file extension
    ''' </summary>
    ''' <remarks></remarks>
    Public Class RotatingLogFile
        Inherits LogBase

        Public Enum WriteModeEnum
            SecureWrite = 1
            Performance = 0
        End Enum

        ' Il nome base del file di log
        Protected pBaseFilename As String
        ' La modalità di scrittura
        Protected pWriteMode As WriteModeEnum = WriteModeEnum.SecureWrite
        ' Lo stream
        Protected pStream As System.IO.StreamWriter
        ' Il giorno a cui fa riferimento lo stream
        Protected pDayStream As DateTime = DateTime.MinValue

        Public Sub New(ByVal BaseFilename As String)
            MyClass.New(BaseFilename, WriteModeEnum.SecureWrite)
        End Sub

        Public Sub New(ByVal BaseFilename As String, ByVal WriteMode As WriteModeEnum)
            pBaseFilename = BaseFilename
            Me.WriteMode = WriteMode
        End Sub

        Public Sub New(ByVal BaseFilename As String, ByVal WriteMode As WriteModeEnum, ByVal Options As LogItemOptionsStructure)
            Me.New(BaseFilename, WriteMode)
            pItemOptions = Options
        End Sub

        ''' <summary>
        ''' The time alone is enough on each line because the date is already part of the file name.
        ''' </summary>
        Protected Overrides Sub CreateItemOptions()
            pItemOptions = New LogItemOptionsStructure(True, "HH.mm.ss", True)
        End Sub

        ''' <summary>
        ''' Restituisce il nome file corretto per un dato giorno (anche se non sarà creato, ne è solo il nome)
        ''' da utilizzare su una certa data data la base del nome file
        ''' </summary>
        ''' <param name="BaseFilename">Il nome base del file</param>
        ''' <returns></returns>
        ''' <remarks>Esempio BaseFilename = C:\DIR0\DIR1\File.ext, quello che verrà restituito sarà C:\DIR0\DIR1\File 2011-02-09.ext per la data corrente</remarks>
        Public Shared Function GetCompleteFilename(ByVal BaseFilename As String) As String
            ' Devo agganciare la data al nome file base
            Return IO.Path.Combine(IO.Path.GetDirectoryName(BaseFilename), IO.Path.GetFileNameWithoutExtension(BaseFilename) & " " & Now.ToString("yyyy-MM-dd") & IO.Path.GetExtension(BaseFilename))

        End Function

        ''' <summary>
        ''' Restituisce il nome completo del file di log per il giorno odierno
        ''' </summary>
        Public ReadOnly Property Filename() As String
            Get
                ' Computed from the current date on every read: for C:\Logs\App.log it returns
                ' C:\Logs\App yyyy-MM-dd.log with today's date filled in.
                Return GetCompleteFilename(pBaseFilename)
            End Get
        End Property

        Public Property WriteMode() As WriteModeEnum
            Get
                Return pWriteMode
            End Get
            Set(ByVal value As WriteModeEnum)
                pWriteMode = value
                ' Switching to Performance opens or rolls the stream at once and keeps it open
                ' across writes. Switching back to SecureWrite closes it, so the next write
                ' reopens it and every write is then flushed.
                If value = WriteModeEnum.Performance Then
                    ' Modalità performance, se c'è uno stream aperto non devo fare nulla
                    If pStream Is Nothing Then
                        ' Mi assicuro che il path necessario esista
                        SHA.EnsurePathExists(Me.Filename)
                        ' Devo creare lo stream, apro in scrittura, in append
                        pStream = New IO.StreamWriter(Me.Filename, True, System.Text.Encoding.UTF8)
                        pDayStream = Now.Date

                    ElseIf pStream IsNot Nothing Then
                        ' Verifica se lo stream è della data corrente
                        If pDayStream <> Now.Date Then
                            ' Il giorno a cui fa riferimento lo stream non è quello corrente, chiudo lo stream e creo il nuovo
                            pStream.Flush()
                            pStream.Close()
                            pStream.Dispose()
                            pStream = Nothing
                            ' Devo creare lo stream, apro in scrittura, in append
                            pStream = New IO.StreamWriter(Me.Filename, True, System.Text.Encoding.UTF8)
                            pDayStream = Now.Date
                        End If
                    End If
                Else
                    If pStream IsNot Nothing Then
                        ' Chiudo lo stream
                        pStream.Flush()
                        pStream.Close()
                        pStream.Dispose()
                        pStream = Nothing
                    End If

                End If
            End Set
        End Property

        ''' <summary>
        ''' The stream opens lazily on the first write. It is reopened when its day differs from
        ''' today, so the switch to the new day's file happens on the first write after midnight,
        ''' not at midnight itself.
        ''' </summary>
        Protected Overrides Sub OnWrite(ByVal Text As String)
            ' VErifica se esiste lo stream di scrittura
            If pStream Is Nothing Then
                ' Mi assicuro che il path necessario esista
                SHA.EnsurePathExists(Me.Filename)
                ' Devo creare lo stream, apro in scrittura, in append
                pStream = New IO.StreamWriter(Me.Filename, True, System.Text.Encoding.UTF8)
                pDayStream = Now.Date
            Else
                If pStream IsNot Nothing Then
                    ' Verifica se lo stream è della data corrente
                    If pDayStream <> Now.Date Then
                        ' Il giorno a cui fa riferimento lo stream non è quello corrente, chiudo lo stream e creo il nuovo
                        pStream.Flush()
                        pStream.Close()
                        pStream.Dispose()
                        pStream = Nothing
                        ' Devo creare lo stream, apro in scrittura, in append
                        pStream = New IO.StreamWriter(Me.Filename, True, System.Text.Encoding.UTF8)
                        pDayStream = Now.Date
                    End If
                End If
            End If

            pStream.Write(Text)

            ' Come devo gestire scrittura e accodamento?
            If Me.WriteMode = WriteModeEnum.SecureWrite Then
                ' Per sicurezza scrivo subito su file
                Me.OnFlush()
            End If
        End Sub

        Protected Overrides Sub OnFlush()
            If pStream IsNot Nothing Then
                pStream.Flush()
            End If
        End Sub

        ''' <summary>
        ''' Leaves pStream set to Nothing, so a later write opens the current day's file again.
        ''' </summary>
        Protected Overrides Sub OnClose()
            If pStream IsNot Nothing Then
                pStream.Flush()
                pStream.Close()
                pStream.Dispose()
                pStream = Nothing
            End If
        End Sub

    End Class

End Namespace

Namespace Log.ThreadSafe
    ''' <summary>
    ''' Classe base per tutte quelle classi che implementano log asincroni thread safe
    ''' </summary>
    ''' <remarks></remarks>
    Public MustInherit Class ThreadSafeLogBase
        Inherits LogBase

#Region " Parametri del thread di fondo"

        ''' <summary>
        ''' Handed to the writer thread as its start argument. The loop reads the cancel flag from
        ''' here but dequeues from the instance's own queue.
        ''' </summary>
        Private Class ThreadStartParams
            Public LogQueue As ConcurrentQueue(Of String)
            Public CancelRequest As ThreadSafeBoolean

            Public Sub New(ByVal LogQueue As ConcurrentQueue(Of String), ByVal CancelRequest As ThreadSafeBoolean)
                Me.LogQueue = LogQueue
                Me.CancelRequest = CancelRequest
            End Sub
        End Class

#End Region

        ' Queste costanti identificano i messaggi "speciali"
        Private Const CloseCommand As String = "!@#"
        ''' <summary>
        ''' A logged text exactly equal to either marker is taken by the writer thread as a command
        ''' and never written. Markers share the queue with ordinary text, so a command is handled
        ''' only after everything enqueued before it.
        ''' </summary>
        Private Const FlushCommand As String = "!#@"

        ' La coda di output
        Private WriterThread As Thread
        Private LogQueue As ConcurrentQueue(Of String)
        Private CancelRequest As ThreadSafeBoolean

        ''' <summary>
        ''' Without an argument, AutoFlush defaults to True.
        ''' </summary>
        Public Sub New()
            Me.AutoFlush = True
            Me.InitThreadInternal()
        End Sub

        Public Sub New(ByVal AutoFlush As Boolean)
            Me.AutoFlush = AutoFlush
            Me.InitThreadInternal()
        End Sub

        Public Sub New(ByVal AutoFlush As Boolean, ByVal Options As LogItemOptionsStructure)
            Me.AutoFlush = AutoFlush
            pItemOptions = Options
            Me.InitThreadInternal()
        End Sub

        ''' <summary>
        ''' A background thread does not keep the process alive at exit, so text still queued at
        ''' that point is not written unless Close has run.
        ''' </summary>
        Private Sub InitThreadInternal()
            Me.LogQueue = New ConcurrentQueue(Of String)
            Me.CancelRequest = New ThreadSafeBoolean
            Me.WriterThread = New Thread(AddressOf Me.WriterThread_Proc)
            Me.WriterThread.IsBackground = True
        End Sub

        Private _AutoFlush As Boolean

        Public Property AutoFlush() As Boolean
            Get
                Return Me._AutoFlush
            End Get
            Set(value As Boolean)
                Me._AutoFlush = value
            End Set
        End Property

        ''' <summary>
        ''' Thread che si occupa di dare uscita sui file 
        ''' </summary>
        ''' <param name="obj"></param>
        ''' <remarks></remarks>
        Protected Overridable Sub WriterThread_Proc(ByVal obj As Object)

            ' Each outer pass takes at most one queued string, polling every 200 ms for up to
            ' about 1000 ms. A successful dequeue skips the sleep, so a backlog drains without
            ' delay. A pass that finds nothing in that window counts as idle and triggers
            ' AutoFlush, so buffered text reaches the file roughly one second after the last
            ' write.
            Dim Values As ThreadStartParams = CType(obj, ThreadStartParams)
            Dim Text As String = Nothing
            Dim AlreadyFlushed As Boolean = True
            Dim Sw As New Stopwatch

            Try

                While Not Values.CancelRequest.Value

                    Sw.Restart()
                    Text = Nothing
                    While Sw.ElapsedMilliseconds < 1000
                        ' Preleva un elemento dalla coda
                        If Me.LogQueue.TryDequeue(Text) Then
                            ' Ho rimosso qualcosa
                            Exit While
                        Else
                            Text = Nothing
                        End If
                        ' Attende per 200 ms
                        Thread.Sleep(200)
                    End While

                    If Text IsNot Nothing Then
                        Select Case Text
                            ' Closing ends the loop, so anything enqueued after the close marker
                            ' is never written.
                            Case CloseCommand
                                Me.OnBackgroundClose()
                                Exit While
                            Case FlushCommand
                                ' Flush immediato, temporizzazione resettata
                                Me.OnBackgroundFlush()
                                AlreadyFlushed = True
                            Case Else
                                ' Testo da scrivere: lo faccio
                                Me.OnBackgroundWrite(Text)
                                AlreadyFlushed = False
                        End Select
                    Else
                        ' AlreadyFlushed keeps idle passes from flushing again and again. Only a
                        ' real write sets it back to False.
                        If (Not AlreadyFlushed) AndAlso Me.AutoFlush Then
                            ' Non ero in scrittura e il tempo di flush è scaduto, devo flushare
                            Me.OnBackgroundFlush()
                            AlreadyFlushed = True
                        End If
                    End If

                End While

            Catch ex As Exception
                ' Release the stream; the next write starts a new writer thread
                Try
                    Me.OnBackgroundClose()
                Catch
                End Try
                Trace.WriteLine(ex.ToString())
            End Try

        End Sub

        ''' <summary>
        ''' Scrive da un punto di vista logico su un log, accodando la scrittura da effettuare in background
        ''' </summary>
        ''' <param name="Text">Il testo da accodare in scrittura</param>
        ''' <remarks></remarks>
        Protected MustOverride Overloads Sub OnBackgroundWrite(ByVal Text As String)

        ''' <summary>
        ''' Effettua il flush del log, accodando la richiesta per il thread in background
        ''' </summary>
        ''' <remarks></remarks>
        Protected MustOverride Sub OnBackgroundFlush()

        ''' <summary>
        ''' Effettua la chiusura del log, accodando la richiesta in background
        ''' </summary>
        ''' <remarks></remarks>
        Protected MustOverride Sub OnBackgroundClose()

        ''' <summary>
        ''' OnClose, OnFlush and OnWrite all use these fields, so none of them can run after this.
        ''' </summary>
        Protected Overrides Sub OnDisposing()
            MyBase.OnDisposing()
            Me.WriterThread = Nothing
            Me.LogQueue = Nothing
            Me.CancelRequest = Nothing
        End Sub

        ''' <summary>
        ''' Waits up to 3000 ms, checking every 100 ms, for the writer thread to reach the close
        ''' marker. If the thread is still alive after that, an ApplicationException is raised. If
        ''' the thread was never started, the method returns at once.
        ''' </summary>
        Protected Overrides Sub OnClose()
            Dim Sw As New Stopwatch
            ' Devo terminare il thread
            Me.LogQueue.Enqueue(CloseCommand)
            If (Me.WriterThread.IsAlive) Then
                ' Devo attendere che il thread si chiuda
                Sw.Start()
                Do While Me.WriterThread.IsAlive AndAlso Sw.ElapsedMilliseconds < 3000
                    Thread.Sleep(100)
                Loop
                If (Me.WriterThread.IsAlive) Then
                    Throw New ApplicationException("Non è stato possibile fermare il thread di scrittura del log nel tempo prestabilito")
                End If
            End If

        End Sub

        ''' <summary>
        ''' Only enqueues the request. The flush happens later on the writer thread, after every
        ''' write queued before it.
        ''' </summary>
        Protected Overrides Sub OnFlush()
            ' Aggiungo una richiesta di flush
            Me.LogQueue.Enqueue(FlushCommand)
        End Sub

        Protected Overrides Sub OnWrite(ByVal Text As String)
            ' The writer thread is created in the constructor but started only by the first write,
            ' so a log that is never written has no running thread.
            SyncLock Me.LogQueue
                If Not Me.WriterThread.IsAlive Then
                    If (Me.WriterThread.ThreadState And Global.System.Threading.ThreadState.Unstarted) = 0 Then
                        Me.WriterThread = New Thread(AddressOf Me.WriterThread_Proc)
                        Me.WriterThread.IsBackground = True
                    End If
                    ' Devo avviare il thread
                    Me.WriterThread.Start(New ThreadStartParams(Me.LogQueue, Me.CancelRequest))
                End If
            End SyncLock
            ' Sto scrivendo senza bloccare
            Me.LogQueue.Enqueue(Text)
        End Sub

    End Class

    ''' <summary>
    ''' Implementa un semplice log in memoria thread safe, capace di sincronizzarsi con una form, e opzionalmente
    ''' un numero massimo di elementi da conservare
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ThreadSafeMemoryLog
        Inherits MemoryLog

        ''' <summary>
        ''' Lock utilizzato contro gli accessi concorrenti in scrittura agli elementi di log
        ''' </summary>
        Public ReadOnly Lock As String = New String("L"c, 1)

        ''' <summary>
        ''' Il form sincronizzante a cui farà riferimento il log
        ''' </summary>
        Protected pSynchronizingForm As System.Windows.Forms.Form
        ''' <summary>
        ''' Marshaller
        ''' </summary>
        Protected Delegate Sub OnItemWritedDelegate(ByVal Item As LogItem)
        Protected OnItemWritedMarshaller As OnItemWritedDelegate = AddressOf OnItemWrittenEx
        Protected Delegate Sub LogItemDelegate(ByVal Item As LogItem)
        ''' <summary>
        ''' These bind the base handlers, so a call marshalled to the form's thread raises the event
        ''' directly instead of passing through the override and its InvokeRequired check again.
        ''' </summary>
        Protected OnFirstItemRemovingMarshaller As LogItemDelegate = AddressOf MyBase.OnFirstItemRemoving
        Protected OnFirstItemRemovedMarshaller As LogItemDelegate = AddressOf MyBase.OnFirstItemRemoved

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal MaxItems As Integer)
            MyBase.New(MaxItems)
        End Sub

        ''' <summary>
        ''' Il form sincronizzante
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SynchronizingForm() As System.Windows.Forms.Form
            Get
                Return pSynchronizingForm
            End Get
            Set(ByVal value As System.Windows.Forms.Form)
                pSynchronizingForm = value
            End Set
        End Property

        Public ReadOnly Property IsSynchronized() As Boolean
            Get
                Return pSynchronizingForm IsNot Nothing
            End Get
        End Property

#Region " Overrides Thread Safe functions (lock)"

        ''' <summary>
        ''' Setting is locked because lowering the limit removes items.
        ''' </summary>
        Public Overrides Property MaxItems() As Integer
            Get
                Return MyBase.MaxItems
            End Get
            Set(ByVal value As Integer)
                SyncLock Lock
                    MyBase.MaxItems = value
                End SyncLock
            End Set
        End Property

        ''' <summary>
        ''' Lock serialises adding and trimming, which happen together inside the base OnWrite.
        ''' </summary>
        Protected Overloads Overrides Sub OnWrite(ByVal Text As String)
            SyncLock Lock
                MyBase.OnWrite(Text)
            End SyncLock
        End Sub

        Protected Overloads Overrides Sub OnWrite(ByVal Item As LogItem)
            SyncLock Lock
                MyBase.OnWrite(Item)
            End SyncLock
        End Sub

        Public Overrides Sub Save(ByVal Filename As String)
            SyncLock Lock
                MyBase.Save(Filename)
            End SyncLock
        End Sub

#End Region

#Region " Funzioni per sincronizzare il form "

        Protected Sub OnItemWrittenEx(ByVal Item As LogItem)
            MyBase.OnItemWritten(Item)
        End Sub

        ''' <summary>
        ''' BeginInvoke does not wait, so handlers on the form's thread may run after later items
        ''' were written or removed. Without a form, or when already on its thread, handlers run on
        ''' the writing thread. This runs outside Lock, because OnWriteInternal calls it after
        ''' OnWrite has returned.
        ''' </summary>
        Protected Overloads Overrides Sub OnItemWritten(ByVal Item As LogItem)
            If Me.IsSynchronized AndAlso Me.pSynchronizingForm.InvokeRequired Then
                ' Devo invocare
                Me.pSynchronizingForm.BeginInvoke(OnItemWritedMarshaller, Item)
            Else
                Me.OnItemWrittenEx(Item)
            End If
        End Sub

#End Region

        Protected Overloads Overrides Sub OnItemWritten(ByVal Text As String)
            OnItemWritten(New LogItem(Me, 0, Text))
        End Sub

        ''' <summary>
        ''' Called from RemoveFirstItem while Lock is held. Marshalled handlers run after the lock
        ''' is released, by which time the item may already be gone from Items.
        ''' </summary>
        Protected Overrides Sub OnFirstItemRemoving(ByVal Item As LogItem)
            If Me.IsSynchronized AndAlso Me.pSynchronizingForm.InvokeRequired Then
                ' Devo invocare
                Me.pSynchronizingForm.BeginInvoke(OnFirstItemRemovingMarshaller, Item)
            Else
                MyBase.OnFirstItemRemoving(Item)
            End If
        End Sub

        Protected Overrides Sub OnFirstItemRemoved(ByVal Item As LogItem)
            If Me.IsSynchronized AndAlso Me.pSynchronizingForm.InvokeRequired Then
                ' Devo invocare
                Me.pSynchronizingForm.BeginInvoke(OnFirstItemRemovedMarshaller, Item)
            Else
                MyBase.OnFirstItemRemoved(Item)
            End If
        End Sub

        ''' <summary>
        ''' The list is built under Lock, so callers get a copy they can enumerate while other
        ''' threads keep writing.
        ''' </summary>
        Public Overrides Function GetItems(ByVal Category As Integer) As System.Collections.Generic.List(Of LogItem)
            SyncLock Lock
                Return MyBase.GetItems(Category)
            End SyncLock
        End Function

    End Class

    ''' <summary>
    ''' Writes to one fixed file through the writer thread of ThreadSafeLogBase.
    ''' </summary>
    Public Class ThreadSafeLogFile
        Inherits ThreadSafeLogBase

        ' Lo stream
        Protected pFilename As String
        Protected pStream As System.IO.StreamWriter
        Public Sub New(ByVal Filename As String)
            MyBase.New()
            pFilename = Filename
        End Sub

        Public Sub New(ByVal Filename As String, ByVal Autoflush As Boolean)
            Me.New(Filename)
            Me.AutoFlush = Autoflush
        End Sub

        Public Sub New(ByVal Filename As String, ByVal Autoflush As Boolean, ByVal Options As LogItemOptionsStructure)
            Me.New(Filename, Autoflush)
            pItemOptions = Options
        End Sub

        Public ReadOnly Property Filename() As String
            Get
                Return pFilename
            End Get
        End Property

        Protected Overridable Sub OnCreateStream()
            ' Mi assicuro che il path esista
            SHA.EnsurePathExists(pFilename)
            pStream = New IO.StreamWriter(pFilename, True, System.Text.Encoding.UTF8)
        End Sub

        Protected Overrides Sub OnBackgroundClose()
            If pStream IsNot Nothing Then
                pStream.Flush()
                pStream.Close()
                pStream.Dispose()
                pStream = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Pushes the writer's buffer and then the file stream's own buffer on to the operating
        ''' system.
        ''' </summary>
        Protected Overrides Sub OnBackgroundFlush()
            If pStream IsNot Nothing Then
                pStream.Flush()
                pStream.BaseStream.Flush()
            End If
        End Sub

        ''' <summary>
        ''' The file is created on the first background write, so a log that never receives text
        ''' leaves no file.
        ''' </summary>
        Protected Overrides Sub OnBackgroundWrite(ByVal Text As String)
            If pStream Is Nothing Then
                Me.OnCreateStream()
            End If
            pStream.Write(Text)
        End Sub

    End Class

    ''' <summary>
    ''' Background counterpart of RotatingLogFile, using the same dated file name.
    ''' </summary>
    Public Class ThreadSafeRotatingLogFile
        Inherits ThreadSafeLogBase

        ' Il nome base del file di log
        Protected pBaseFilename As String
        ' Lo stream
        Protected pStream As System.IO.StreamWriter
        ' Il giorno a cui fa riferimento lo stream
        Protected pDayStream As DateTime = DateTime.MinValue

        Public Sub New(ByVal BaseFilename As String)
            MyBase.New()
            pBaseFilename = BaseFilename
        End Sub

        Public Sub New(ByVal BaseFilename As String, ByVal AutoFlush As Boolean)
            Me.New(BaseFilename)
            Me.AutoFlush = AutoFlush
        End Sub

        Public Sub New(ByVal BaseFilename As String, ByVal AutoFlush As Boolean, ByVal Options As LogItemOptionsStructure)
            Me.New(BaseFilename, AutoFlush)
            pItemOptions = Options
        End Sub

        ''' <summary>
        ''' Time only, since the date is in the file name.
        ''' </summary>
        Protected Overrides Sub CreateItemOptions()
            pItemOptions = New LogItemOptionsStructure(True, "HH.mm.ss", True)
        End Sub

        ''' <summary>
        ''' Restituisce il nome completo del file di log per il giorno odierno
        ''' </summary>
        Public ReadOnly Property Filename() As String
            Get
                Return RotatingLogFile.GetCompleteFilename(pBaseFilename)
            End Get
        End Property

        ''' <summary>
        ''' The name is read once, so the folder check and the open use the same file even if the
        ''' date changes in between.
        ''' </summary>
        Protected Overridable Sub OnCreateStream()
            Dim Filename As String = Me.Filename
            ' Mi assicuro che il path esista
            SHA.EnsurePathExists(Filename)
            ' Creo lo stream
            pStream = New IO.StreamWriter(Filename, True, System.Text.Encoding.UTF8)
            pDayStream = Now.Date
        End Sub

        Protected Overrides Sub OnBackgroundClose()
            If pStream IsNot Nothing Then
                pStream.Flush()
                pStream.Close()
                pStream.Dispose()
                pStream = Nothing
            End If
        End Sub

        Protected Overrides Sub OnBackgroundFlush()
            If pStream IsNot Nothing Then
                pStream.Flush()
                pStream.BaseStream.Flush()
            End If
        End Sub

        ''' <summary>
        ''' Every use of pStream in this class runs on the writer thread, so the day check and the
        ''' reopen never overlap.
        ''' </summary>
        Protected Overrides Sub OnBackgroundWrite(ByVal Text As String)
            If pStream Is Nothing Then
                Me.OnCreateStream()
            ElseIf pStream IsNot Nothing Then
                ' Verifica se lo stream è della data corrente
                If pDayStream <> Now.Date Then
                    ' Il giorno a cui fa riferimento lo stream non è quello corrente, chiudo lo stream e creo il nuovo
                    Me.OnBackgroundClose()
                    ' Mi assicuro che il path necessario esista
                    Me.OnCreateStream()
                End If
            End If

            pStream.Write(Text)

        End Sub

    End Class

End Namespace
