' Supporting types for a terminal library: configuration keys that map to and from ConfigKeyEnum
' names, event argument classes that carry a received ZPacket with its decoded fields, and lists
' of fingerprints and users with lookups and free-slot helpers. ThreadSafeBuffer passes records
' between threads: producers call Enqueue, which signals an event, and consumers wait on that
' event and then take records under a reader-writer lock. UsersList stamps its terminal onto each
' user it receives. ZTermCommException turns numeric error codes into readable messages.
Imports System.Collections.ObjectModel
Imports System.Text
''' <summary>
''' Struttura chiave di configurazione (case insensitive)
''' </summary>
Public Structure ConfigKey
    ''' <summary>
    ''' Holds either an enum member name with each "_" turned into "~", or any raw string; a default
    ''' instance holds Nothing.
    ''' </summary>
    Private Key As String

    Public Sub New(ByVal ConfigKey As ConfigKeyEnum)
        ' A hypothetical member X_Y becomes the key "X~Y"; StandardConfigKey reverses the
        ' replacement.
        Key = ConfigKey.ToString.Replace("_", "~")
    End Sub

    Public Sub New(ByVal Key As String)
        Me.Key = Key
    End Sub

    Public Overrides Function ToString() As String
        Return Key
    End Function

    Public ReadOnly Property StandardConfigKey() As ConfigKeyEnum
        Get
            Dim Result As ConfigKeyEnum
            ' Any string that names no member maps to Unknown; Enum.TryParse also accepts numeric
            ' text, so "3" yields the value 3.
            If System.Enum.TryParse(If(Key, "").Replace("~", "_"), Result) Then
                Return Result
            Else
                Return ConfigKeyEnum.Unknown
            End If
        End Get
    End Property

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj IsNot Nothing AndAlso obj.GetType() Is GetType(ConfigKey) Then
            Dim refObj As ConfigKey = CType(obj, ConfigKey)
            ' Equality rests only on the key string, so a key built from an enum member equals one
            ' built from the same "~" text.
            Return refObj.ToString() = Me.ToString()
        Else
            Return False
        End If
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Hashes the same string Equals compares, so equal keys land in the same bucket.
        Return Me.ToString.GetHashCode
    End Function

    Public Shared Operator =(ByVal left As ConfigKey, ByVal right As ConfigKey) As Boolean
        Return left.Equals(right)
    End Operator

    Public Shared Operator <>(ByVal left As ConfigKey, ByVal right As ConfigKey) As Boolean
        Return Not (left = right)
    End Operator
End Structure

''' <summary>
''' Lista chiavi di configurazione (case insensitive)
''' </summary>
Public Class ConfigKeyList
    Inherits KeyedCollection(Of String, ConfigKey)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal ParamArray ConfigKeys As ConfigKeyEnum())
        MyBase.New()
        ' Each key goes through Add, so a repeated key throws ArgumentException and the keys
        ' before it stay in the list.
        AddRange(ConfigKeys)
    End Sub

    Public Sub New(ByVal ParamArray ConfigKeys As ConfigKey())
        MyBase.New()
        AddRange(ConfigKeys)
    End Sub

    Public Sub AddRange(ByVal ParamArray ConfigKeys As ConfigKeyEnum())
        For Each Key In ConfigKeys
            Add(New ConfigKey(Key))
        Next
    End Sub

    Public Sub AddRange(ByVal ParamArray ConfigKeys As ConfigKey())
        For Each Key In ConfigKeys
            Add(Key)
        Next
    End Sub

    Protected Overrides Function GetKeyForItem(ByVal item As ConfigKey) As String
        ' Items are indexed by the "~" form of the key, the same text ToString returns.
        Return item.ToString
    End Function
End Class

#Region "EventArgs"
Public Class ConnectionEventArgs : Inherits EventArgs
    Public ReadOnly Result As ConnectResult

    Friend Sub New(ByVal Result As ConnectResult)
        MyBase.New()
        Me.Result = Result
    End Sub
End Class

Public Class PinRequestEventArgs : Inherits EventArgs
    ''' <summary>
    ''' Left at -1 unless an event handler assigns a value, which the raiser can read back after the
    ''' event.
    ''' </summary>
    Public Pin As Integer = -1

    Friend Sub New()
        MyBase.New()
    End Sub

End Class

Public Class DisconnectionEventArgs : Inherits EventArgs
    ''' <summary>
    ''' Two flags: whether the link went down and whether that was a normal disconnection.
    ''' </summary>
    Public ReadOnly Disconnected, NormalDisconnection As Boolean

    Friend Sub New(ByVal Disconnected As Boolean, ByVal NormalDisconnection As Boolean)
        Me.Disconnected = Disconnected
        Me.NormalDisconnection = NormalDisconnection
    End Sub

End Class

Public Class DumpConfigProgressEventArgs : Inherits EventArgs
    Public ReadOnly CurrentIndex As Integer, Count As Integer, CurrentKey As String

    Friend Sub New(ByVal CurrentIndex As Integer, ByVal Count As Integer, ByVal CurrentKey As String)
        Me.CurrentIndex = CurrentIndex
        Me.Count = Count
        Me.CurrentKey = CurrentKey
    End Sub
End Class

Public Class DataDownloadStartEventArgs : Inherits EventArgs
    Public Operation As ZPacket.CommandEnum

    Public Sub New(ByVal Operation As ZPacket.CommandEnum)
        Me.Operation = Operation
    End Sub

End Class

Public Class DataDownloadProgressEventArgs : Inherits EventArgs
    Public ReadOnly Operation As ZPacket.CommandEnum
    Public ReadOnly RawDataPacket As Byte()
    Public ReadOnly ReceivedLen As Integer, TotalLen As Integer

    ''' <summary>
    ''' Note that TotalLen comes before ReceivedLen in the parameter order.
    ''' </summary>
    Public Sub New(ByVal Operation As ZPacket.CommandEnum, ByVal RawDataPacket As Byte(), ByVal TotalLen As Integer, ByVal ReceivedLen As Integer)
        Me.Operation = Operation
        Me.RawDataPacket = RawDataPacket
        Me.TotalLen = TotalLen
        Me.ReceivedLen = ReceivedLen
    End Sub
End Class

Public Class DataDownloadEndEventArgs : Inherits EventArgs
    Public ReadOnly Operation As ZPacket.CommandEnum
    ''' <summary>
    ''' Se la recezione non è completa e viene lanciato l'evento blocking, mettendo questo flag a true si rinuncia alla ricezione
    ''' </summary>
    Public Cancel As Boolean = False
    Public ReadOnly RecordDownloaded As Integer

    ''' <summary>
    ''' Numero di byte ricevuti
    ''' </summary>
    Public ReadOnly BytesReceived As Integer
    ''' <summary>
    ''' Indica se è stato scaricato tutto correttamente. Se è false forse il device aveva degli errori oppure la ricezione è stata interrotta
    ''' </summary>
    Public ReadOnly DownloadCompleted As Boolean
    ''' <summary>
    ''' Tempo trascorso in ricezione e decodifica dei dati
    ''' </summary>
    Public ReadOnly ReceiveAndDecodeTimeElapsed As TimeSpan
    Public ReadOnly RecordPerSecond As Single
    Public ReadOnly RawBuf As Byte()
    Public ReadOnly Records As Object()

    ''' <summary>
    ''' Used when only the outcome matters; counts, raw buffer and records stay at their defaults
    ''' (0, Nothing, zero elapsed time).
    ''' </summary>
    Public Sub New(ByVal Operation As ZPacket.CommandEnum, ByVal DownloadCompleted As Boolean)
        Me.Operation = Operation
        Me.DownloadCompleted = DownloadCompleted
    End Sub

    Public Sub New(ByVal Operation As ZPacket.CommandEnum, ByVal DownloadCompleted As Boolean, ByVal RecordDownloaded As Integer, ByVal BytesReceived As Integer, ByVal ReceiveAndDecodeTimeElapsed As TimeSpan, ByVal RawBuf As Byte(), ByVal Records As Object())
        Me.Operation = Operation
        Me.DownloadCompleted = DownloadCompleted
        Me.RecordDownloaded = RecordDownloaded
        Me.BytesReceived = BytesReceived
        Me.ReceiveAndDecodeTimeElapsed = ReceiveAndDecodeTimeElapsed
        ' 500 records in 2.5 seconds give 200; zero elapsed time gives infinity, or NaN when no
        ' records were counted.
        Me.RecordPerSecond = CType(CSng(RecordDownloaded) / (ReceiveAndDecodeTimeElapsed.TotalSeconds), Single)
        Me.RawBuf = RawBuf
        Me.Records = Records
    End Sub
End Class

Public Class ZTermRealTimeEventEventArgs : Inherits EventArgs
    Public ReadOnly Packet As ZPacket

    Public Sub New(ByVal Packet As ZPacket)
        Me.Packet = Packet
    End Sub
End Class

Public Class ZtermAttendanceEventArgs : Inherits ZTermRealTimeEventEventArgs

    ''' <summary>
    ''' Codice utente, nel caso di ingresso da FPI o da tast. esterna è 0 (stringa vuota)
    ''' </summary>
    Public ReadOnly UserCode As String

    Public Sub New(ByVal Packet As ZPacket, ByVal UserCodeLenght As Integer)
        MyBase.New(Packet)
        ' Reads the first UserCodeLenght bytes as ASCII and cuts at the first NUL: with length 9
        ' and data "123" followed by zeros the code is "123"; shorter data gives "".
        If Packet.Data.Length >= UserCodeLenght Then
            UserCode = Encoding.ASCII.GetString(Packet.Data, 0, UserCodeLenght)
            Dim PCut As Integer = UserCode.IndexOf(ControlChars.NullChar)
            If PCut >= 0 Then UserCode = UserCode.Substring(0, PCut)
        Else
            UserCode = ""
        End If
    End Sub

End Class


Public Class VerifyUserIndexEventArgs : Inherits ZTermRealTimeEventEventArgs
    Public UserIndex As UInt32

    Public Sub New(ByVal Packet As ZPacket, ByVal UserIndex As UInt32)
        MyBase.New(Packet)
        Me.UserIndex = UserIndex
    End Sub

    Public ReadOnly Property UserVerified() As Boolean
        Get
            ' UInt32.MaxValue is the value that marks a failed match; any other index counts as
            ' verified.
            Return Me.UserIndex <> UInt32.MaxValue
        End Get
    End Property

End Class

Public Class EnrollUserEventArgs : Inherits ZTermRealTimeEventEventArgs
    Public UserIndex As UInt32

    Public Sub New(ByVal Packet As ZPacket, ByVal UserIndex As UInt32)
        MyBase.New(Packet)
        Me.UserIndex = UserIndex
    End Sub

End Class

Public Class VerifyUserCodeEventArgs : Inherits ZTermRealTimeEventEventArgs
    Public ReadOnly UserCode As UInt32

    Public Sub New(ByVal Packet As ZPacket, ByVal UserCode As UInt32)
        MyBase.New(Packet)
        Me.UserCode = UserCode
    End Sub

End Class

Public Class RFIDReadEventArgs : Inherits ZTermRealTimeEventEventArgs
    Public ReadOnly RFIDCode As UInt32
    Public ReadOnly ReadDevice As ReadDeviceEnum

    Public Sub New(ByVal Packet As ZPacket, ByVal RFIDCode As UInt32, ByVal ReadDevice As ReadDeviceEnum)
        MyBase.New(Packet)
        Me.RFIDCode = RFIDCode
        Me.ReadDevice = ReadDevice
    End Sub

End Class

Public Class KeyPressEventArgs : Inherits ZTermRealTimeEventEventArgs
    Public ReadOnly KeyCode As Integer

    Friend Sub New(ByVal Packet As ZPacket, ByVal KeyCode As Integer)
        MyBase.New(Packet)
        Me.KeyCode = KeyCode
    End Sub

End Class

Public Class AlarmEventArgs : Inherits ZTermRealTimeEventEventArgs
    Public ReadOnly AlarmType As AlarmEnum
    ''' <summary>
    ''' Tipo di allarme coercizione
    ''' </summary>
    Public ReadOnly DuressAlarmType As Integer
    ''' <summary>
    ''' Numero di serie dell'utente che ha provocato l'allarme coercizione
    ''' </summary>
    Public ReadOnly DuressSerialNumber As Integer
    ''' <summary>
    ''' Tipo di autorizzazione dell’utente che ha provocato l’allarme
    ''' </summary>
    Public ReadOnly DuressMatchingWay As UInt32

    ''' <summary>
    ''' Three constructors: a plain alarm type, a duress alarm with the user's details, and an
    ''' undecoded packet; the duress fields are set only by the second.
    ''' </summary>
    Friend Sub New(ByVal Packet As ZPacket, ByVal AlarmType As AlarmEnum)
        MyBase.New(Packet)
        Me.AlarmType = AlarmType
    End Sub

    Friend Sub New(ByVal Packet As ZPacket, ByVal DuressAlarmType As Integer, ByVal DuressSerialNumber As Integer, ByVal DuressMatchingWay As UInt32)
        MyBase.New(Packet)
        Me.AlarmType = AlarmEnum.Duress
        Me.DuressAlarmType = DuressAlarmType
        Me.DuressSerialNumber = DuressSerialNumber
        Me.DuressMatchingWay = DuressMatchingWay
    End Sub

    Friend Sub New(ByVal Packet As ZPacket)
        MyBase.New(Packet)
        Me.AlarmType = AlarmEnum.Unknown
    End Sub

End Class

Public Class DeviceFoundEventArgs : Inherits EventArgs
    Public ReadOnly EndPoint As System.Net.IPEndPoint

    Public Sub New(ByVal EndPoint As System.Net.IPEndPoint)
        MyBase.New()
        Me.EndPoint = EndPoint
    End Sub

End Class

Public Class UnexpectedErrorEventArgs : Inherits EventArgs
    Public ReadOnly Exception As Exception
    Public ReadOnly Source As String
    ''' <summary>
    ''' Se è true, va riavviata la comunicazione
    ''' </summary>
    Public Blocking As Boolean

    ''' <summary>
    ''' Blocking is writable so handlers can change it after the event is raised.
    ''' </summary>
    Public Sub New(ByVal Exception As Exception, ByVal Source As String, ByVal Blocking As Boolean)
        MyBase.New()
        Me.Exception = Exception
        Me.Source = Source
        Me.Blocking = Blocking
    End Sub

End Class
#End Region

Public Class FingerprintsList : Inherits List(Of FingerprintInfo)
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Restituisce tutte le impronte dell'utente specificato
    ''' </summary>
    Public Function GetUserFingerprints(ByVal UserIndex As UInt16) As FingerprintsList
        Dim ResultL As New FingerprintsList
        For Each FPInfo In Me
            If FPInfo.UserIndex = UserIndex Then
                ResultL.Add(FPInfo)
            End If
        Next
        Return ResultL
    End Function

    ''' <summary>
    ''' Restituisce una specifica impronta dell'utente specificato
    ''' </summary>
    Public Function GetUserFingerprint(ByVal UserIndex As UInt16, ByVal FingerprintIndex As Byte) As FingerprintInfo
        ' Returns the first match or Nothing.
        For Each FPInfo In Me
            If FPInfo.UserIndex = UserIndex AndAlso FPInfo.FingerprintIndex = FingerprintIndex Then
                Return FPInfo
            End If
        Next
        Return Nothing
    End Function


    Public Shared Operator =(ByVal FPL1 As FingerprintsList, ByVal FPL2 As FingerprintsList) As Boolean
        ' Uses Is rather than = on the operands, so the null checks do not recurse into this
        ' operator.
        If FPL1 Is Nothing AndAlso FPL2 IsNot Nothing OrElse FPL1 IsNot Nothing AndAlso FPL2 Is Nothing Then
            Return False
        ElseIf FPL1 Is Nothing AndAlso FPL2 Is Nothing Then
            Return True
        ElseIf FPL2.Count <> FPL1.Count Then
            Return False
        Else
            Dim FPI1 As FingerprintInfo
            ' For each fingerprint of the second list, finds one with the same FingerprintIndex in
            ' the first list; the inner loop never exits early, so the last match wins, and
            ' UserIndex is not compared. Templates must be byte-equal.
            For Each FPI2 In FPL2
                FPI1 = Nothing
                For Each FPIX1 In FPL1
                    If FPIX1.FingerprintIndex = FPI2.FingerprintIndex Then FPI1 = FPIX1
                Next
                If FPI1 Is Nothing Then
                    Return False
                Else
                    If Not Binary.AreArrayEqual(FPI1.Template, FPI2.Template) Then
                        Return False
                    End If
                End If
            Next
            ' Same check in the other direction, so lists holding indices 0 and 1 with equal
            ' templates match regardless of order.
            For Each FPI2 In FPL1
                FPI1 = Nothing
                For Each FPIX2 In FPL2
                    If FPIX2.FingerprintIndex = FPI2.FingerprintIndex Then FPI1 = FPIX2
                Next
                If FPI1 Is Nothing Then
                    Return False
                Else
                    If Not Binary.AreArrayEqual(FPI1.Template, FPI2.Template) Then
                        Return False
                    End If
                End If
            Next
            Return True
        End If
    End Operator

    Public Shared Operator <>(ByVal FPL1 As FingerprintsList, ByVal FPL2 As FingerprintsList) As Boolean
        Return Not (FPL1 = FPL2)
    End Operator

End Class

''' <summary>
''' Lista di utenti
''' </summary>
Public Class UsersList : Inherits List(Of UserInfo)
    ''' <summary>
    ''' Termianle di riferimento (può essere qualunque oggetto che derivi da un terminale! Evitare assolutamente di mettere un riferimento qui)
    ''' </summary>
    Private Term As ZTerm

    Friend Sub New(ByVal Term As ZTerm)
        MyBase.New()
        Me.Term = Term
    End Sub

    ''' <summary>
    ''' Overloads hides the List methods instead of overriding them, so calls made through a List(Of
    ''' UserInfo) reference add users without setting Term.
    ''' </summary>
    Public Overloads Sub Add(ByVal Item As UserInfo)
        Item.Term = Term
        MyBase.Add(Item)
    End Sub

    Public Overloads Sub AddRange(ByVal Collection As System.Collections.Generic.IEnumerable(Of UserInfo))
        ' A Nothing collection is ignored; the collection is enumerated twice, once to set Term
        ' and once to add.
        If Collection IsNot Nothing Then
            For Each User In Collection
                User.Term = Term
            Next
            MyBase.AddRange(Collection)
        End If
    End Sub

    Default Public Overloads Property Item(ByVal Index As Integer) As UserInfo
        Get
            Return MyBase.Item(Index)
        End Get
        Set(ByVal value As UserInfo)
            ' Replacing an element also stamps the list's terminal onto the new user.
            value.Term = Term
            MyBase.Item(Index) = value
        End Set
    End Property


    ''' <summary>
    ''' Ricerca il primo indice libero
    ''' </summary>
    Public Function GetFreeIndex() As UInt16
        ' Marks every used index, then scans from 1, so index 0 is never offered: users at 1, 2
        ' and 4 give 3, and 0 comes back when 1 to 65534 are all taken.
        Dim IsUsed(UInt16.MaxValue - 1) As Boolean
        For Each User In Me
            IsUsed(User.Index) = True
        Next
        For Index As UInt16 = 1 To UInt16.MaxValue - 1
            If Not IsUsed(Index) Then Return Index
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Restituisce il codice numerico successivo al massimo codice presente
    ''' </summary>
    Public Function GetFreeCode() As String
        ' Codes that are blank or non-numeric are skipped: codes "7", "A12" and "15" give "16",
        ' and an empty list gives "1".
        Dim MaxValue As Integer = 0
        For Each User In Me
            If User.Code IsNot Nothing AndAlso User.Code.Trim <> "" Then
                If IsNumeric(User.Code) Then
                    MaxValue = Math.Max(MaxValue, CInt(User.Code))
                End If
            End If
        Next
        Return CStr(MaxValue + 1)
    End Function

    ''' <summary>
    ''' cerca in base al codice, restituisce nothing se non trova nulla
    ''' </summary>
    Public ReadOnly Property ItemByCode(ByVal Code As String) As UserInfo
        Get
            For Each User In Me
                ' VB string equality treats Nothing and "" as equal, so searching for "" also
                ' finds a user whose Code is Nothing.
                If User.Code = Code Then
                    Return User
                End If
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' cerca in base alla carta, restituisce nothing se non trova nulla
    ''' </summary>
    Public ReadOnly Property ItemByCard(ByVal Card As UInt64) As UserInfo
        Get
            For Each User In Me
                If User.Card = Card Then
                    Return User
                End If
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' cerca in base all'indice, restituisce nothing se non trova nulla
    ''' </summary>
    Public ReadOnly Property ItemByIndex(ByVal Index As UInt16) As UserInfo
        Get
            For Each User In Me
                If User.Index = Index Then
                    Return User
                End If
            Next
            Return Nothing
        End Get
    End Property


    Public Function ContainsIndex(ByVal Index As UInt16) As Boolean
        Return ItemByIndex(Index) IsNot Nothing
    End Function

    Public Function ContainsCode(ByVal Code As String) As Boolean
        Return ItemByCode(Code) IsNot Nothing
    End Function

    Public Function ContainsCard(ByVal Card As UInt64) As Boolean
        Return ItemByCard(Card) IsNot Nothing
    End Function

    ''' <summary>
    ''' Restituisce l'indice in base al codice, se il codice non è presente restituisce il prime indice libero
    ''' </summary>
    Public Function GetIndexByCode(ByVal Code As String) As UInt16
        ' The free index is not reserved: two calls before any user is added return the same
        ' index.
        Dim UI As UserInfo = ItemByCode(Code)
        If UI IsNot Nothing Then
            Return UI.Index
        Else
            Return GetFreeIndex()
        End If
    End Function

    ''' <summary>
    ''' Restituisce il codice in base all'indice, se l'indice non è presente restituisce il primo codice libero
    ''' </summary>
    Public Function GetCodeByIndex(ByVal Index As UInt16) As String
        ' As with GetIndexByCode, the returned code is only computed, not taken, until a user with
        ' it is added.
        Dim UI As UserInfo = ItemByIndex(Index)
        If UI IsNot Nothing Then
            Return UI.Code
        Else
            Return GetFreeCode()
        End If
    End Function


    Public Function RemoveByIndex(ByVal Index As Integer) As Boolean
        ' Removes the first user with that index; the result tells whether one was found.
        Dim Usr As UserInfo = ItemByIndex(CType(Index, UInt16))
        If Usr IsNot Nothing Then
            Remove(Usr)
            Return True
        Else
            Return False
        End If
    End Function

    Public Overloads Sub Sort()
        MyBase.Sort()
    End Sub

    ''' <summary>
    ''' Verifica eventuali Indici, Codici o Carte duplicati nella lista, se ThrowExceptions è tre, lancia eccezioni, altrimenti restituisce un Boolean (vero significa che non ci sono utenti duplicati).
    ''' </summary>
    ''' <remarks>Anche se restituisce True, la lista potrebbe non essere compatibile corn il terminale specificato (ad es. puà esserci più di un utente senza codice, carta o fpt, base tempi....)</remarks>
    Public Function CheckDuplicates(ByVal ThrowExceptions As Boolean) As Boolean
        ' Compares every pair of distinct objects, testing index, then code, then card; only the
        ' first clash found is reported, and card 0 never counts, so many users without a card
        ' still pass.
        For Each UserI As UserInfo In Me
            For i As Integer = 0 To Count - 1
                If Me(i) IsNot UserI Then
                    If Me(i).Index = UserI.Index Then
                        If ThrowExceptions Then
                            Throw New ApplicationException("There are more than one user with Index " & CStr(UserI.Index))
                        Else
                            Return False
                        End If
                    ElseIf Me(i).Code = UserI.Code Then
                        If ThrowExceptions Then
                            Throw New ApplicationException("There are more than one user with code " & UserI.Code)
                        Else
                            Return False
                        End If
                    ElseIf Me(i).Card <> 0 AndAlso Me(i).Card = UserI.Card Then
                        If ThrowExceptions Then
                            Throw New ApplicationException("There are more than one user with card " & UserI.Card)
                        Else
                            Return False
                        End If
                    End If
                End If
            Next
        Next
        Return True
    End Function

End Class

''' <remarks>Fare attenzione a non utilizzare questo buffer per mezzo di una recorset.movenext durante un output in un datagridview o in altre componenti, perchè quando si scatena il try dequeue il recordset viene invalidato</remarks>
Public Class ThreadSafeBuffer(Of RecordType)
    Implements IDisposable

    ''' <summary>
    ''' Public so callers can hold it across several operations; TryDequeue and Enqueue take it
    ''' themselves.
    ''' </summary>
    Public RWLock As New Threading.ReaderWriterLockSlim
    Private Buffer As New List(Of RecordType)
    ''' <summary>
    ''' Set by every Enqueue and reset only when TryDequeue empties the buffer, so after a partial
    ''' dequeue it stays set while records remain.
    ''' </summary>
    Private ResetEvent As New Threading.ManualResetEventSlim

    ''' <summary>
    ''' Aggiunge un recordnel buffer thread safe
    ''' </summary>
    Public Sub Enqueue(ByVal Record As RecordType)
        RWLock.EnterWriteLock()
        Try
            Buffer.Add(Record)
        Finally
            RWLock.ExitWriteLock()
        End Try
        ' Signalled after the write lock is released, so woken waiters can take the lock at once.
        ResetEvent.Set()
    End Sub

    ''' <summary>
    ''' Cerca di copiare il contenuto del buffer in Records, se ci riesce restituisce vero.
    ''' Se il numero di record > MaxRecords li copia tutti, altrimenti ne copia  MaxRecords e li rimuove dal buffer, se MaxRecords = 0 viene considerato un numero infinito di record
    ''' </summary>
    Public Function TryDequeue(ByVal MaxRecords As Integer, ByRef Records As RecordType()) As Boolean
        ' Only one thread can hold the upgradeable lock, so concurrent dequeuers run one at a
        ' time; Enqueue's write lock waits until this one is released.
        RWLock.EnterUpgradeableReadLock()
        Try
            If Buffer.Count > 0 Then
                ' A buffer of 10 with MaxRecords 4 returns the first 4 and keeps 6; with
                ' MaxRecords 20 or 0 it returns all 10 and empties the buffer.
                If Buffer.Count <= MaxRecords OrElse MaxRecords <= 0 Then
                    Records = Buffer.ToArray
                    RWLock.EnterWriteLock()
                    Try
                        Buffer.Clear()
                    Finally
                        RWLock.ExitWriteLock()
                    End Try
                    ' Reset while still holding the upgradeable lock, so no Enqueue can add a
                    ' record between Clear and Reset.
                    ResetEvent.Reset()
                Else
                    ReDim Records(MaxRecords - 1)
                    Buffer.CopyTo(0, Records, 0, MaxRecords)
                    RWLock.EnterWriteLock()
                    Try
                        Buffer.RemoveRange(0, MaxRecords)
                    Finally
                        RWLock.ExitWriteLock()
                    End Try
                End If
                Return True
            Else
                Return False
            End If
        Finally
            RWLock.ExitUpgradeableReadLock()
        End Try
    End Function


    ''' <summary>
    ''' Attende che si presenti un evento o scade il timeout, se l'evento avviene va cercato di dequeuare, se riesce restituisce vero e aggiorna Records
    ''' </summary>
    Public Function WaitAndDequeue(ByVal MaxRecords As Integer, ByRef Records As RecordType(), ByVal TimeoutmSec As Integer, Optional ByVal DoEvents As Boolean = False) As Boolean
        ' A zero or negative timeout returns False at once, even when records are waiting.
        If TimeoutmSec <= 0 Then
            Return False
        ElseIf DoEvents Then
            Dim sw As New Stopwatch
            sw.Start()
            ' Polls the event while pumping Windows Forms messages, so a UI thread stays
            ' responsive; it spins without sleeping until the timeout ends.
            While sw.ElapsedMilliseconds <= TimeoutmSec
                If ResetEvent.IsSet AndAlso TryDequeue(MaxRecords, Records) Then Return True
                System.Windows.Forms.Application.DoEvents()
            End While
            Return False
        Else
            ' If another consumer empties the buffer between the wake-up and TryDequeue, this
            ' returns False without waiting out the remaining time.
            If ResetEvent.Wait(TimeoutmSec) AndAlso TryDequeue(MaxRecords, Records) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Attende fino a Timeout e se che si presenti un evento poi tenta un dequeue da 1 record, se ha successo carica in record
    ''' </summary>
    Public Function WaitAndDequeueSingle(ByRef Record As RecordType, ByVal TimeoutmSec As Integer, Optional ByVal DoEvents As Boolean = False) As Boolean
        Dim Arr() As RecordType = Nothing
        If WaitAndDequeue(1, Arr, TimeoutmSec, DoEvents) Then
            ' Arr holds exactly one element here, since MaxRecords is 1.
            Record = Arr(0)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Attende fino a TimeoutmSec e se si presenta un evento tenta un dequeue da 1 record, se ha successo ne restituisce uno, altrimenti restituisce Nothing
    ''' </summary>
    Public Function WaitAndDequeueInline(ByVal TimeoutmSec As Integer, Optional ByVal DoEvents As Boolean = False) As RecordType
        Dim Arr() As RecordType = Nothing
        If WaitAndDequeue(1, Arr, TimeoutmSec, DoEvents) Then
            Return Arr(0)
        Else
            ' For a value type this is its default, such as 0, which cannot be told apart from a
            ' real record of that value.
            Return Nothing
        End If
    End Function


#Region "IDisposable Support"
    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only explicit disposal clears the buffer and frees the lock and event; there is no
        ' finalizer, and the flag makes later calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                Buffer.Clear()
                RWLock.Dispose()
                ResetEvent.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

Public Class ZTermCommException : Inherits Exception
    Public ReadOnly ErrorID As ErrorEnum

    ''' <summary>
    ''' Aliases share a value with Not_Connected or Reply_NonExpectedReply, so they get the same
    ''' message from GetErrorDescr.
    ''' </summary>
    Public Enum ErrorEnum As UInt16
        Not_Connected = 0
        Reply_Timeout = 1
        Reply_NonExpectedReply = 2
        Reply_SynchroError = 3
        DeviceError = 4
        UnknownError = 5
        FailedAuthentication = 6
        NotConnected = Not_Connected
        DeviceNotConnected = Not_Connected
        NonExpectedReply = Reply_NonExpectedReply

        Reply_Error = 2001
        Reply_Retry = 2003
        Reply_Repeat = 2004
        Reply_Unauthorized = 2005

        Reply_Unknown = 65535
        Reply_CommandError = 65533
        Reply_InitError = 65532
        Reply_DataError = 65531
    End Enum

    ''' <summary>
    ''' With no arguments the error is taken to be a timeout.
    ''' </summary>
    Public Sub New()
        MyBase.New(GetErrorDescr(ErrorEnum.Reply_Timeout))
        ErrorID = ErrorEnum.Reply_Timeout
    End Sub

    Public Sub New(ByVal ErrorID As ErrorEnum)
        MyBase.New(GetErrorDescr(ErrorID))
        Me.ErrorID = ErrorID
    End Sub

    Public Sub New(ByVal ErrorID As ErrorEnum, ByVal Message As String)
        MyBase.New(GetErrorDescr(ErrorID) & ": " & Message)
        Me.ErrorID = ErrorID
    End Sub

    Public Sub New(ByVal ErrorID As ErrorEnum, ByVal Message As String, ByVal InnerException As Exception)
        MyBase.New(GetErrorDescr(ErrorID) & ": " & Message, InnerException)
        Me.ErrorID = ErrorID
    End Sub

    Public Sub New(ByVal ErrorID As ZPacket.CommandEnum)
        ' The command value is reinterpreted numerically as an ErrorEnum, so only values equal to
        ' an ErrorEnum member get a named message.
        MyBase.New(GetErrorDescr(CType(ErrorID, ErrorEnum)))
        Me.ErrorID = CType(ErrorID, ErrorEnum)
    End Sub

    Public Sub New(ByVal ErrorID As ZPacket.CommandEnum, ByVal Message As String)
        MyBase.New(GetErrorDescr(CType(ErrorID, ErrorEnum)) & ": " & Message)
        Me.ErrorID = CType(ErrorID, ErrorEnum)
    End Sub

    Public Sub New(ByVal ErrorID As ZPacket.CommandEnum, ByVal Message As String, ByVal InnerException As Exception)
        MyBase.New(GetErrorDescr(CType(ErrorID, ErrorEnum)) & ": " & Message, InnerException)
        Me.ErrorID = CType(ErrorID, ErrorEnum)
    End Sub

    Public Shared Function GetErrorDescr(ByVal ErrorID As ErrorEnum) As String
        ' Cases are matched by numeric value; DeviceError (4) has no case and yields "Other error:
        ' 0x4", and 300 yields "Other error: 0x12C".
        Select Case ErrorID
            Case ErrorEnum.Not_Connected
                Return "Not connected"

            Case ErrorEnum.Reply_NonExpectedReply
                Return "Non expected reply"

            Case ErrorEnum.Reply_SynchroError
                Return "Synchronization error"

            Case ErrorEnum.UnknownError
                Return "Unknown error"

            Case ErrorEnum.FailedAuthentication
                Return "Authentication failed"

            Case ErrorEnum.Reply_CommandError
                Return "Command error"

            Case ErrorEnum.Reply_DataError
                Return "Data error"

            Case ErrorEnum.Reply_Error
                Return "Command execution failed on device"

            Case ErrorEnum.Reply_InitError
                Return "Not initialized"

            Case ErrorEnum.Reply_Repeat
                Return "Repeat"

            Case ErrorEnum.Reply_Retry
                Return "Registered event occured (retry?)"

            Case ErrorEnum.Reply_Timeout
                Return "No reply from device (timeout)"

            Case ErrorEnum.Reply_Unauthorized
                Return "Connection not authorized"

            Case ErrorEnum.Reply_Unknown
                Return "Unknown command"

            Case Else
                Return "Other error: 0x" & Hex(CLng(ErrorID))
        End Select
    End Function

    Public ReadOnly Property ErrorDescr() As String
        Get
            ' Recomputed from ErrorID each time, so it has no ": " suffix added by the
            ' constructors.
            Return GetErrorDescr(ErrorID)
        End Get
    End Property

End Class
