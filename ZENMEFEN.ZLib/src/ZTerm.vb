' Base class for a connection to a terminal device. Subclasses supply the transport through the
' MustOverride members: connect, disconnect, send one packet and get the reply, and clone. This
' class keeps the device data read from the terminal, a packet buffer, the events and a log. Log
' lines go into a concurrent queue, and a ZTermLogWriter thread exists only while logging is on.
' CopyRequestedDataFrom moves cached device data and log ownership from one instance to another.
Imports System.Runtime.InteropServices
Imports System.Collections.Concurrent
Imports System.Windows.Forms

Partial Public MustInherit Class ZTerm
  Implements IDisposable, ICloneable

#Region "Proprietà/metodi da implementare nelle classi figlie"
  Protected MustOverride Function OnClone() As Object
  Public MustOverride ReadOnly Property URI() As String
  ''' <summary>
  ''' Takes one request packet and returns the reply packet from the transport.
  ''' </summary>
  Protected MustOverride Function OnSend(ByVal Packet As ZPacket) As ZPacket
  Protected MustOverride Function OnCommConnect() As Boolean
  Protected MustOverride Function OnCommDisconnect() As Boolean
#End Region

#Region "Variabili membro"
  ''' <summary>
  ''' Defaults of 3000 ms and 3 retries. Subclasses can read or change them because they are
  ''' Protected.
  ''' </summary>
  Protected pTimeoutMSec As Integer = 3000
  Protected pRetries As Integer = 3
  Protected pConnected As Boolean
  ''' <summary>
  ''' Shared, so one collection serves every ZTerm instance and every subclass.
  ''' </summary>
  Private Shared ReadOnly pModels As New Specialized.StringCollection()
  Protected PacketsBuf As New ThreadSafeBuffer(Of ZPacket)

  Protected pLastError As ZTermCommException
  ''' <summary>
  ''' Stays at Date.MinValue until something assigns it.
  ''' </summary>
  Protected pLastErrDate As Date = Date.MinValue

  Protected pSessionID, pLastReplyID As Long
  Protected pSynchroForm As Form
  Protected pUsers As UsersList
  Protected pFingerprints As FingerprintsList
  ''' <summary>
  ''' Starts at 0. UserCodeLengthRequested starts False beside it.
  ''' </summary>
  Protected pUserCodeLength As Integer = 0

  Protected pLastStatusRequested As Boolean = False
  Protected pLastStatus As DeviceMemoryStatus

  Private PrivilegedUser As Boolean = False
  Private UserCodeLengthRequested As Boolean = False

  Private pAddress As String
  Private pPlatform As String = Nothing
  Private pPWInfoInCustData As Boolean = False
  Private pCustData As String = Nothing
  Private pPWKey As String = Nothing
  Private pManufacturer As String = Nothing
  Private pDeviceModel As String = Nothing
  Private pDeviceID As String = Nothing
  Private pFailedAuth As Boolean = False
  Private pTag As Object
  Private pFirmwareVer As String = Nothing
  Private pSerialNumber As String = Nothing
  Private pProductionDate As Date = Date.MinValue
  Private pName As String = Nothing
  Private pFingerprintAlgorithm As FingerprintAlgorithmEnum = FingerprintAlgorithmEnum.Unknown
  ''' <summary>
  ''' Assigning Nothing to an Integer stores 0.
  ''' </summary>
  Private pPin As Integer = Nothing
  ''' <summary>
  ''' The reference is ReadOnly but the contents are not. CopyRequestedDataFrom adds entries to it,
  ''' and StringDictionary.Add throws ArgumentException on a key that is already present.
  ''' </summary>
  Private ReadOnly pCustomValues As New Specialized.StringDictionary

  Friend LogLines As New ConcurrentQueue(Of String)
  Private LogActive As Boolean = False
  Private LogWriterThread As ZTermLogWriter

  Private pNewProtocol As Boolean = False
  Private pWrongAttendanceRecords As New List(Of ZTermWrongAttendanceRecord)
  ''' <summary>
  ''' Returns the internal list itself, not a copy, so any change by a caller changes this
  ''' terminal's records.
  ''' </summary>
  Public ReadOnly Property WrongAttendanceRecords() As List(Of ZTermWrongAttendanceRecord)
    Get
      Return pWrongAttendanceRecords
    End Get
  End Property

#End Region

#Region "Funzione integrate di copia dati tra oggetti"
  ''' <summary>
  ''' Copies the cached data, but not the address, session and reply IDs, connection flag, synchro
  ''' form, timeout, retries, protocol flag or wrong attendance records. Users and fingerprints get
  ''' new list objects, and the users list is owned by Me. Their elements are added from the
  ''' source's lists and are not rebuilt here. Custom values are added one by one, so a key this
  ''' instance already holds makes Add throw.
  ''' </summary>
  Protected Sub CopyRequestedDataFrom(ByVal SourceTerm As ZTerm)

    With SourceTerm
      Me.pLastError = .pLastError
      Me.pLastErrDate = .pLastErrDate
      If .pUsers IsNot Nothing Then
        Me.pUsers = New UsersList(Me)
        Me.pUsers.AddRange(.pUsers)
      End If
      If .pFingerprints IsNot Nothing Then
        Me.pFingerprints = New FingerprintsList
        Me.pFingerprints.AddRange(.pFingerprints)
      End If
      Me.pUserCodeLength = .pUserCodeLength
      Me.pLastStatusRequested = .pLastStatusRequested
      Me.pLastStatus = .pLastStatus
      Me.PrivilegedUser = .PrivilegedUser
      Me.UserCodeLengthRequested = .UserCodeLengthRequested
      Me.pPlatform = .pPlatform
      Me.pPWInfoInCustData = .pPWInfoInCustData
      Me.pCustData = .pCustData
      Me.pPWKey = .pPWKey
      Me.pManufacturer = .pManufacturer
      Me.pDeviceModel = .pDeviceModel
      Me.pFailedAuth = .pFailedAuth
      Me.pTag = .pTag
      Me.pFirmwareVer = .pFirmwareVer
      Me.pSerialNumber = .pSerialNumber
      Me.pProductionDate = .pProductionDate
      Me.pName = .pName
      Me.pFingerprintAlgorithm = .pFingerprintAlgorithm
      Me.pPin = .pPin
      Me.pDeviceID = .pDeviceID
      For Each Key As String In .pCustomValues.Keys
        Me.pCustomValues.Add(Key, .pCustomValues(Key))
      Next
      ' The log moves instead of being duplicated. Turning it off on the source stops that writer
      ' thread, then this instance starts its own.
      If SourceTerm.IsLogActive Then
        SourceTerm.IsLogActive = False
        Me.IsLogActive = True
      End If
    End With

  End Sub
#End Region


#Region "Gestione del Log"
  Public Property IsLogActive() As Boolean
    Get
      Return Me.LogActive
    End Get
    Set(ByVal value As Boolean)
      ' Setting the current value again does nothing, so no second writer thread is started.
      If value <> Me.LogActive Then
        If Me.LogWriterThread IsNot Nothing Then
          AddLog(LogType.LOG, "LOG DISATTIVATO")
          Me.LogWriterThread.Stop(3000)
          Me.LogWriterThread = Nothing
        End If
        Me.LogActive = value
        If value Then
          Me.LogWriterThread = New ZTermLogWriter(Me)
          ' The separator and the "LOG ATTIVATO" line are queued after the new writer starts, and
          ' LogActive is already True at that point.
          Me.LogWriterThread.Start(Threading.ThreadPriority.Normal, True)
          AddLogSeparator()
          AddLog(LogType.LOG, "LOG ATTIVATO")
        End If
      End If
    End Set
  End Property

  Protected Sub AddLog(ByVal Prefix As LogType, ByVal Text As String)
    If Me.LogActive Then
      Dim p As String
      ' The prefix is the current managed thread ID, formatted from its 4 bytes by
      ' Binary.GetHexStr, followed by the log type in brackets. With LogType.NONE the prefix is
      ' empty.
      If Prefix <> LogType.NONE Then
        p = "{" & Binary.GetHexStr(BitConverter.GetBytes(Threading.Thread.CurrentThread.ManagedThreadId)) & "} [" & Prefix.ToString & "]"
      Else
        p = ""
      End If
      ' Pads the prefix to 18 characters. With NONE it becomes 18 spaces, so all lines keep the
      ' same column.
      p = p.PadRight(18)
      ' Continuation lines get the 18-character prefix plus 25 spaces. The timestamp "yyyy-MM-dd
      ' HH:mm:ss.fff" is 23 characters and sits between two spaces in the format, so every extra
      ' line starts under the first line's text.
      Text = Text.Replace(vbNewLine, vbNewLine & p & New String(" "c, 25))
      Dim s = String.Format("{0} {1:yyyy-MM-dd HH:mm:ss.fff} {2}", p, Now, Text)
      Me.LogLines.Enqueue(s)
    End If
  End Sub

  ''' <summary>
  ''' Does not check LogActive, so the separator is queued even when logging is off.
  ''' </summary>
  Protected Sub AddLogSeparator()
    Me.LogLines.Enqueue("------------------------------------------------------------------------------")
  End Sub

  ''' <summary>
  ''' Public entry point for callers. Their text is tagged with LogType.APP.
  ''' </summary>
  Public Sub AddLog(ByVal Text As String)
    AddLog(LogType.APP, Text)
  End Sub
#End Region


#Region "Eventi"

  Public Event BeforeConnection As BeforeConnectionEventHandler
  Public Event AfterConnection As AfterConnectionEventHandler
  Public Event BeforeDisconnection As BeforeDisconnectionEventHandler
  Public Event AfterDisconnection As AfterDisconnectionEventHandler

  Public Event PinRequest As PinRequestEventHandler
  Public Event DataDownloadStart As DataDownloadStartEventHandler
  Public Event DataDownloadProgress As DataDownloadProgressEventHandler
  Public Event DataDownloadEnd As DataDownloadEndEventHandler
  Public Event UnexpectedError As UnexpectedErrorEventHandler

  Public Event DumpConfigProgress As DumpConfigProgressEventHandler

  Public Event RTFingerPress As RTFingerPressEventHandler
  Public Event RTVerifyFinger As RTVerifyFingerEventHandler
  Public Event RTVerifyRFID As RTVerifyRFIDEventHandler
  Public Event RTRFIDRead As RTRFIDReadEventHandler
  Public Event RTKeyPress As RTKeyPressEventHandler
  Public Event RTAlarm As RTAlarmEventHandler
  Public Event RTUnlock As RTUnlockEventHandler

  Public Event RTEnrollUser As RTEnrollUserEventHandler
  Public Event RTEnrollFinger As RTEnrollFingerEventHandler
  Public Event RTAttendance As RTAttendanceEventHandler
  Public Event RTCaptureFinger As RTCaptureFingerEventHandler
  Public Event RTUnknownEvent As RTUnknownEventEventHandler
#End Region

#Region "Operazioni generiche di supporto"

  ''' <summary>
  ''' One delegate instance per terminal for each event, each bound to the matching ...Ex method.
  ''' They are created when the object is constructed and are never reassigned.
  ''' </summary>
  Private ReadOnly OnRTFingerPressMarshaller As New OnRTFingerPressDelegate(AddressOf OnRTFingerPressEx)
  Private ReadOnly OnRTVerifyRFIDMarshaller As New OnRTVerifyRFIDDelegate(AddressOf OnRTVerifyRFIDEx)
  Private ReadOnly OnRTVerifyFingerMarshaller As New OnRTVerifyFingerDelegate(AddressOf OnRTVerifyFingerEx)
  Private ReadOnly OnRTRFIDReadMarshaller As New OnRTRFIDReadDelegate(AddressOf OnRTRFIDReadEx)
  Private ReadOnly OnRTKeyPressMarshaller As New OnRTKeyPressDelegate(AddressOf OnRTKeyPressEx)
  Private ReadOnly OnRTAlarmMarshaller As New OnRTAlarmDelegate(AddressOf OnRTAlarmEx)
  Private ReadOnly OnRTUnlockMarshaller As New OnRTUnlockDelegate(AddressOf OnRTUnlockEx)
  Private ReadOnly OnRTEnrollUserMarshaller As New OnRTEnrollUserDelegate(AddressOf OnRTEnrollUserEx)
  Private ReadOnly OnRTEnrollFingerMarshaller As New OnRTEnrollFingerDelegate(AddressOf OnRTEnrollFingerEx)
  Private ReadOnly OnRTAttendanceMarshaller As New OnRTAttendanceDelegate(AddressOf OnRTAttendanceEx)
  Private ReadOnly OnRTCaptureFingerMarshaller As New OnRTCaptureFingerDelegate(AddressOf OnRTCaptureFingerEx)
  Private ReadOnly OnRTUnknownEventMarshaller As New OnRTUnknownEventDelegate(AddressOf OnRTUnknownEventEx)
  Private ReadOnly OnBeforeConnectionMarshaller As New OnBeforeConnectionDelegate(AddressOf OnBeforeConnectionEx)
  Private ReadOnly OnAfterConnectionMarshaller As New OnAfterConnectionDelegate(AddressOf OnAfterConnectionEx)
  Private ReadOnly OnBeforeDisconnectionMarshaller As New OnBeforeDisconnectionDelegate(AddressOf OnBeforeDisconnectionEx)
  Private ReadOnly OnAfterDisconnectionMarshaller As New OnAfterDisconnectionDelegate(AddressOf OnAfterDisconnectionEx)
  Private ReadOnly OnPinRequestMarshaller As New OnPinRequestDelegate(AddressOf OnPinRequestEx)
  Private ReadOnly OnDataDownloadStartMarshaller As New OnDataDownloadStartDelegate(AddressOf OnDataDownloadStartEx)
  Private ReadOnly OnDataDownloadProgressMarshaller As New OnDataDownloadProgressDelegate(AddressOf OnDataDownloadProgressEx)
  Private ReadOnly OnDataDownloadEndMarshaller As New OnDataDownloadEndDelegate(AddressOf OnDataDownloadEndEx)
  Private ReadOnly OnDumpConfigProgressMarshaller As New OnDumpConfigProgressDelegate(AddressOf OnDumpConfigProgressEx)
  Private ReadOnly OnUnexpectedErrorMarshaller As New OnUnexpectedErrorDelegate(AddressOf OnUnexpectedErrorEx)

#End Region


#Region "IDisposable Support"
  Private disposedValue As Boolean ' Per rilevare chiamate ridondanti
#End Region

End Class
