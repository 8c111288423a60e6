''' <summary>Estende la classe SerialPort gestendo lettori RFID</summary>
Public Class RFIDReader
    Inherits IO.Ports.SerialPort

#Region " Inner Classes "
    ''' <summary>Classe per la decodifica delle informazioni nel codice
    ''' letto</summary>
    Public Class CodeInfo
        ''' <summary>Codice RFID origianle</summary>
        ''' <remarks></remarks>
        Private pCode(4) As Byte
        ''' <summary>Codice RFID invertito bit per bit</summary>
        Private pInvertedCode(4) As Byte
        ''' <summary>Codice numerico derivato dal codice invertito</summary>
        Private pNumericCode As Long
        ''' <summary>Codice testuale derivato dal codice numerico</summary>
        Private pStringCode As String
        ''' <summary>Costruttore. Interpreta l'array di byte e produce
        ''' le versioni dei codici interpretati</summary>
        Public Sub New(ByVal CodBuf() As Byte)
            ' Calcolo del codice e del codice invertito
            Array.Copy(CodBuf, pCode, 5)
            ' The inversion is applied to a copy, so Code keeps the bytes exactly as received.
            Array.Copy(pCode, pInvertedCode, 5)
            Binary.InvertBitsPerByte(pInvertedCode)
            ' Calcolo del codice numerico e testuale
            pNumericCode = Binary.GetSignedValue(pInvertedCode, 0, _
                pInvertedCode.Length, Binary.Endianess.LittleEndian)
            ' Padding to 13 digits gives the fixed width that Code6 and Code8 slice. Example:
            ' NumericCode 12345 gives "0000000012345", Code6 "012345", Code8 "00012345".
            pStringCode = CStr(pNumericCode).PadLeft(13, "0"c)
        End Sub
        ''' <summary>Codice RFID originale</summary>
        Public ReadOnly Property Code() As Byte()
            Get
                ' Returns the stored array itself, so a caller that changes it changes this
                ' CodeInfo.
                Return pCode
            End Get
        End Property
        ''' <summary>Codice RFID invertito bit per bit</summary>
        Public ReadOnly Property InvertedCode() As Byte()
            Get
                Return pInvertedCode
            End Get
        End Property
        ''' <summary>Codice RFID numerico</summary>
        Public ReadOnly Property NumericCode() As Long
            Get
                Return pNumericCode
            End Get
        End Property
        ''' <summary>Codice RFID come stringa di 13 cifre</summary>
        Public ReadOnly Property StringCode() As String
            Get
                Return pStringCode
            End Get
        End Property
        ''' <summary>Codice RFID come stringa delle ultime 6 cifre</summary>
        Public ReadOnly Property Code6() As String
            Get
                ' The offsets assume StringCode is exactly 13 characters: 7 + 6 = 13.
                Return pStringCode.Substring(7, 6)
            End Get
        End Property
        ''' <summary>Codice RFID come stringa delle ultime 8 cifre</summary>
        Public ReadOnly Property Code8() As String
            Get
                ' 5 + 8 = 13, so these are the last 8 characters only while StringCode stays 13
                ' long.
                Return pStringCode.Substring(5, 8)
            End Get
        End Property
        ''' <summary>Codice RFID in formato Wiegand 26 bit</summary>
        Public ReadOnly Property Wiegand26() As String
            Get
                ' Uses the last three inverted bytes (24 bits). 24 bits hold at most 16,777,215,
                ' which fits the 8-digit format.
                Return Binary.GetSignedValue(pInvertedCode, 2, 3, _
                    Binary.Endianess.LittleEndian).ToString(New String("0"c, 8))
            End Get
        End Property
        ' Codice originale in esadecimale
        Public ReadOnly Property CodeHex() As String
            Get
                Return Binary.GetHexStr(pCode)
            End Get
        End Property
        ' Codice invertito in formato esadecimale
        Public ReadOnly Property InvertedCodeHex() As String
            Get
                Return Binary.GetHexStr(pInvertedCode)
            End Get
        End Property
    End Class
    ''' <summary>Argomento comune per gli eventi RFIDRead e RFIDRemove</summary>
    Public Class RFIDEventArgs
        Inherits EventArgs
        ''' <summary>Antenna che ha generato la lettura</summary>
        Public ReadOnly AntennaIndex As Byte
        ''' <summary>Costruttore. Richiamato dal module interno</summary>
        Friend Sub New(ByVal AntennaIndex As Byte)
            Me.AntennaIndex = AntennaIndex
        End Sub
    End Class
    ''' <summary>Argomento dell'evento RFIDRead</summary>
    Public Class RFIDReadEventArgs
        Inherits RFIDEventArgs
        ''' <summary>Informazioni sul codice letto</summary>
        Public ReadOnly Code As CodeInfo
        ''' <summary>Costruttore. Richiamato dal modulo interno</summary>
        Friend Sub New(ByVal RAWCode() As Byte, ByVal AntennaIndex As Byte)
            MyBase.New(AntennaIndex)
            Me.Code = New CodeInfo(RAWCode)
        End Sub
    End Class
    ''' <summary>Argomento per l'evento RFIDReadError</summary>
    Public Class RFIDReadErrorEventArgs
        Inherits EventArgs
        ''' <summary>Dati acquisiti</summary>
        Public RawData() As Byte
        ''' <summary>Costruttore. Richiamato dal modulo interno</summary>
        Friend Sub New(ByVal RawData() As Byte)
            ' The bytes are copied so that later changes to the caller's buffer do not alter the
            ' data a handler sees.
            Me.RawData = New Byte(RawData.Length - 1) {}
            Array.Copy(RawData, Me.RawData, RawData.Length)
        End Sub
    End Class
#End Region

#Region " Proxy for On... methods "
    ''' <summary>Firma dell'evento RFIDRead</summary>
    Public Delegate Sub RFIDReadEventHandler( _
        ByVal sender As Object, ByVal e As RFIDReadEventArgs)
    ''' <summary>Firma dell'evento RFIDRemoved</summary>
    Public Delegate Sub RFIDRemovedEventHandler( _
        ByVal sender As Object, ByVal e As RFIDEventArgs)
    ''' <summary>Firma dell'evento RFIDReadError</summary>
    Public Delegate Sub RFIDReadErrorEventHandler( _
        ByVal sender As Object, ByVal e As RFIDReadErrorEventArgs)
    ''' <summary>Rappresenta l'evento che viene sollevato quando viene
    ''' letto un nuovo codice</summary>
    Public Event RFIDRead As RFIDReadEventHandler
    ''' <summary>Rappresenta l'evento che viene sollevato quando viene
    ''' rimosso il codice precedentemente letto</summary>
    Public Event RFIDRemoved As RFIDRemovedEventHandler
    ''' <summary>Rappresenta l'evento che viene sollevato quando c'è
    ''' un errore di acquisizione</summary>
    Public Event RFIDReadError As RFIDReadErrorEventHandler
    ''' <summary>Implementa l'evento RFIDRead del controllo, nel thread
    ''' che ha creato il controllo stesso</summary>
    Private Sub RFIDReadEx(ByVal RAWCode() As Byte, ByVal AntennaIndex As Byte)
        ' Runs on the calling thread. The Async methods decide whether this is the form's thread.
        RaiseEvent RFIDRead(Me, New RFIDReadEventArgs(RAWCode, AntennaIndex))
    End Sub
    ''' <summary>Implementa l'evento RFIDRemoved del controllo, nel thread
    ''' che ha creato il controllo stesso</summary>
    Private Sub RFIDRemovedEx(ByVal AntennaIndex As Byte)
        RaiseEvent RFIDRemoved(Me, New RFIDEventArgs(AntennaIndex))
    End Sub
    ''' <summary>Implementa l'evento RFIDReadError del controllo, nel thread
    ''' che ha creato il controllo stesso</summary>
    Private Sub RFIDReadErrorEx(ByVal RawData() As Byte)
        RaiseEvent RFIDReadError(Me, New RFIDReadErrorEventArgs(RawData))
    End Sub
    ''' <summary>
    ''' Copies the bad packet and raises RFIDReadError, marshalled to the ContainerForm thread when
    ''' one is set.
    ''' </summary>
    Private Sub AsyncRFIDReadErr(ByVal Buffer() As Byte, _
    ByVal Offset As Integer, ByVal Length As Integer)
        ' Creo la copia del buffer che altrimenti andrebbe perduto nel ciclo
        Dim RFIDData(Length - 1) As Byte
        Array.Copy(RxBuffer, Offset, RFIDData, 0, Length)
        ' With no form, the event runs on the thread that raised DataReceived, which is not the UI
        ' thread.
        If pContainerForm Is Nothing Then
            ' Non c'è thread associato
            RFIDReadErrorEx(RFIDData)
        Else
            ' Controllo se l'handle della linea è già stato creato oppure
            ' se la linea appartiene ad un altro thread
            If pContainerForm.InvokeRequired Then
                ' Se il controllo è stato creato da un thread diverso
                ' da quello attuale effettuo la marshalling di chiamata
                pContainerForm.BeginInvoke(RFIDReadErrorMarshaller, _
                    New Object() {RFIDData})
            Else
                ' Altrimenti sollevo l'evento nel thread corrente
                ' come con qualunque altro controllo
                RFIDReadErrorEx(RFIDData)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies the code bytes and raises RFIDRead, marshalled to the ContainerForm thread when one
    ''' is set.
    ''' </summary>
    Private Sub AsyncRFIDRead(ByVal Buffer() As Byte, _
    ByVal Offset As Integer, ByVal Length As Integer, _
    ByVal AntennaIndex As Byte)
        ' Creo la copia del buffer che altrimenti andrebbe perduto nel ciclo
        Dim RFIDData(Length - 1) As Byte
        ' The copy is required because BeginInvoke does not wait. RxBuffer is shifted by
        ' RemoveFromBuffer before the handler runs.
        Array.Copy(Buffer, Offset, RFIDData, 0, Length)
        If pContainerForm Is Nothing Then
            ' Non c'è thread associato
            RFIDReadEx(RFIDData, AntennaIndex)
        Else
            ' Controllo se l'handle della linea è già stato creato oppure
            ' se la linea appartiene ad un altro thread
            If pContainerForm.InvokeRequired Then
                ' Se il controllo è stato creato da un thread diverso
                ' da quello attuale effettuo la marshalling di chiamata
                pContainerForm.BeginInvoke(RFIDReadMarshaller, _
                    New Object() {RFIDData, AntennaIndex})
            Else
                ' Altrimenti sollevo l'evento nel thread corrente
                ' come con qualunque altro controllo
                RFIDReadEx(RFIDData, AntennaIndex)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only the antenna index is passed here, so there is no buffer to copy.
    ''' </summary>
    Private Sub AsyncRFIDRemoved(ByVal AntennaIndex As Byte)
        If pContainerForm Is Nothing Then
            ' Non c'è thread associato
            RFIDRemovedEx(AntennaIndex)
        Else
            ' Controllo se l'handle della linea è già stato creato oppure
            ' se la linea appartiene ad un altro thread
            If pContainerForm.InvokeRequired Then
                ' Invoco nel thread proprietario del controllo
                pContainerForm.BeginInvoke(RFIDRemovedMarshaller, _
                    New Object() {AntennaIndex})
            Else
                ' Invoco nel thread corrente
                RFIDRemovedEx(AntennaIndex)
            End If
        End If
    End Sub
    ''' <summary>Delegato per l'implementazione di await/begininvoke</summary>
    Protected Delegate Sub OnRFIDReadDelegate( _
        ByVal RAWCode() As Byte, ByVal AntennaIndex As Byte)
    ''' <summary>Oggetto delegato per l'implementazione di await/begininvoke</summary>
    Protected RFIDReadMarshaller As OnRFIDReadDelegate = AddressOf RFIDReadEx
    ''' <summary>Delegato per l'implementazione di await/begininvoke</summary>
    Protected Delegate Sub OnRFIDRemovedDelegate(ByVal AntennaIndex As Byte)
    ''' <summary>Oggetto delegato per l'implementazione di await/begininvoke</summary>
    Protected RFIDRemovedMarshaller As OnRFIDRemovedDelegate = AddressOf RFIDRemovedEx
    ''' <summary>Delegato per l'implementazione di await/begininvoke</summary>
    Protected Delegate Sub OnRFIDReadErrorDelegate(ByVal RawData() As Byte)
    ''' <summary>Oggetto delegato per l'implementazione di await/begininvoke</summary>
    Protected RFIDReadErrorMarshaller As OnRFIDReadErrorDelegate = AddressOf RFIDReadErrorEx
#End Region

    ' Carattere di attivazione comunicazione
    ' STX in Wiegand
    Private Const STX As Byte = 2
    ' Buffer di ricezione
    Protected RxBuffer(1024) As Byte
    ''' <summary>
    ''' The count of valid bytes at the start of RxBuffer. RxBuffer(1024) has 1025 elements.
    ''' </summary>
    Protected RxBufferLen As Integer = 0
    ' Indice generico
    Protected Index As Integer
    ''' <summary>Form che funge da contenitore per il controllo</summary>
    Protected pContainerForm As Form
    ' Ultimo codice letto
    Protected LastCodeRead0(4) As Byte
    ''' <summary>
    ''' The last code seen on each antenna. A repeat of the same code is dropped until removal or
    ''' Close clears it.
    ''' </summary>
    Protected LastCodeRead1(4) As Byte
    ' Antenna dell'ultimo codice letto
    Protected LastAntenna As Byte = 0
    ''' <summary>Costruttore.</summary>
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>Apre la linea di comunicazione con il lettore</summary>
    Public Overloads Sub Open()
        MyBase.Open()
    End Sub
    ''' <summary>Chiude la linea di comunicazione con il lettore</summary>
    Public Overloads Sub Close()
        MyBase.Close()
        ' Resetting the stored codes makes a badge already present raise RFIDRead again after
        ' reopening.
        LastAntenna = 0
        LastCodeRead0 = New Byte(4) {}
        LastCodeRead1 = New Byte(4) {}
    End Sub
    ''' <summary>Imposta l'oggetto Form usato per sincronizzare le letture
    ''' al thread. Se non impostato gli eventi provengono da un altro
    ''' thread</summary>
    <System.ComponentModel.DefaultValue(GetType(Form), "Nothing"), _
    System.ComponentModel.Category("Behavior"), _
    System.ComponentModel.Description("Imposta l'oggetto Form usato " & _
    "per sincronizzare le letture al thread. Se non impostato gli " & _
    "eventi provengono da un altro thread.")> _
    Public Property ContainerForm() As Form
        Get
            Return pContainerForm
        End Get
        Set(ByVal Value As Form)
            ' Nothing means events are raised on the serial port's receive thread.
            pContainerForm = Value
        End Set
    End Property
    ''' <summary>Cerca un determinato bytye nel buffer</summary>
    ''' <returns>Offset relativo a cui è stato trovato il byte o
    ''' -1 se non trovato</returns>
    Private Function BufFind(ByVal Buffer() As Byte, ByVal Offset As Integer, _
    ByVal Count As Integer, ByVal ByteToFind As Byte) As Integer
        ' Returns the absolute index into Buffer, not an index relative to Offset.
        For RelOffset As Integer = Offset To Offset + Count - 1
            If Buffer(RelOffset) = ByteToFind Then
                Return RelOffset
            End If
        Next
        Return -1
    End Function
    ''' <summary>Confronta due porzioni di buffer per verifica lettura
    ''' corretta</summary>
    ''' <returns>Vero/Falso a seconda che le due porzioni siano uguali
    ''' o no</returns>
    Private Function ArrayCompare(ByVal Buffer1() As Byte, ByVal Offset1 As Integer, _
    ByVal Buffer2() As Byte, ByVal Offset2 As Integer, ByVal Length As Integer) As Boolean
        ' A Length of 0 returns True.
        For RelOffset As Integer = 0 To Length - 1
            If Buffer1(Offset1 + RelOffset) <> Buffer2(Offset2 + RelOffset) Then
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>Rimuove una porzione di buffer, traslando la ma necessaria
    ''' nelle operazioni di copia all'inizio</summary>
    ''' <param name="Buffer">Buffer da cui rimuovere dati</param>
    ''' <param name="BufferLen">Lunghezza del buffer</param>
    ''' <param name="BytesToRemove">Byte da rimuovere</param>
    Private Sub RemoveFromBuffer(ByRef Buffer() As Byte, ByRef BufferLen As Integer, _
        ByVal BytesToRemove As Integer)
        ' Controllo i parametri
        If BytesToRemove > BufferLen Then
            ' Removing more than is stored would leave a negative length.
            Throw New ArgumentException(String.Format( _
                "BytesToRemove({0}) deve essere <= BufferLen({1})", BytesToRemove, BufferLen))
        ElseIf BytesToRemove = BufferLen Then
            ' Rimuovo tutto. Non si può eseguire la copia "con buco" perché 
            ' il controllo di sforamento fallirebbe
            BufferLen = 0
            ' Only the length is reset. Stale bytes left in the array are past BufferLen and are
            ' ignored.
            Exit Sub
        End If
        ' Salvo in un buffer di appoggio
        Dim BufferCopy(BufferLen - BytesToRemove - 1) As Byte
        ' Example: with BufferLen 10 and 3 bytes removed, bytes 3..9 move to 0..6 and BufferLen
        ' becomes 7.
        Array.Copy(Buffer, BytesToRemove, BufferCopy, 0, BufferLen - BytesToRemove)
        ' Aggiorno la lunghezza del buffer
        BufferLen = BufferLen - BytesToRemove
        ' Ricopio i dati validi all'inizio del buffer
        Array.Copy(BufferCopy, 0, Buffer, 0, BufferLen)
    End Sub
    ''' <summary>Parser principale del buffer di ricezione</summary>
    Private Sub RFIDReader_DataReceived( _
    ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) _
    Handles Me.DataReceived
        ' Cerco se ci sono dati nel buffer (indipendentemente dal
        ' significato che gli verrà poi dato, botta e risposta o dati spontanei)
        Dim BytesRead As Integer = Read(RxBuffer, RxBufferLen, RxBuffer.Length - RxBufferLen)
        ' Controllo che ci siano dati disponibili a partire dal primo carattere STX
        ' (Direzione Wiegand->PC)
        If BytesRead > 0 Then
            Dim STXIndex As Integer
            Dim BytesToRead As Integer
            ' New bytes were appended after any partial packet kept from the previous event.
            RxBufferLen += BytesRead
            ' Ciclo finché ci sono dati da elaborare nel buffer
            Do While RxBufferLen > 0
                ' Read only fills the free space, so a full buffer means no valid packet was found
                ' in it. The whole buffer is discarded.
                If RxBufferLen >= RxBuffer.Length Then
                    ' Errore, buffer privo di significato per sovralunghezza
                    ' Svuoto e interrompo
                    RxBufferLen = 0
                    Exit Sub
                Else
                    ' Every packet starts with STX. Bytes before it are noise, and searching for
                    ' STX resynchronises the parser.
                    STXIndex = BufFind(RxBuffer, 0, RxBufferLen, STX)
                End If
                If STXIndex = -1 Then
                    ' Se non c'è STX nel buffer svuoto
                    RxBufferLen = 0
                    ' With no STX present, nothing in the buffer can start a packet.
                    Exit Sub
                ElseIf STXIndex > 0 Then
                    ' C'è STX, ma non all'inizio
                    Dim TempBuf(RxBuffer.Length - 1) As Byte
                    ' Copio le informazioni correnti nel buffer tampone
                    Array.Copy(RxBuffer, 0, TempBuf, 0, RxBufferLen)
                    ' Salvo dall'indice STX in RxBuffer
                    Array.Copy(TempBuf, STXIndex, RxBuffer, 0, RxBufferLen - STXIndex)
                    ' Rimuovo la porzione non significativa di stringa
                    RxBufferLen -= STXIndex
                End If
                ' Rispetto alla STX la terza informazione è la dimensione totale
                If RxBufferLen < 3 Then
                    ' Per interpretare devo sapere quanto è lungo il tutto
                    Exit Sub
                End If
                ' Packet layout: STX, byte 1, length byte, payload, then an XOR checksum of all
                ' previous bytes. The total is the length byte + 3, e.g. 7 gives 10 bytes and 2
                ' gives 5.
                BytesRead = RxBuffer(2) + 3
                ' A partial packet stays in RxBuffer for the next DataReceived.
                If RxBufferLen < BytesRead Then
                    ' Dati insufficienti, aspetto il resto
                    Exit Sub
                End If
                ' Calcolo il checsum e lo confronto
                If RxBuffer(BytesRead - 1) <> Binary.CalcXORCheck8(RxBuffer, 0, BytesRead - 1) Then
                    ' Errore di checksum
                    AsyncRFIDReadErr(RxBuffer, 0, BytesRead)
                    ' Rimuovo dal buffer e sposto la testina
                    RemoveFromBuffer(RxBuffer, RxBufferLen, BytesRead)
                    ' The bad packet is removed here, so skip the removal at the end of the loop.
                    Continue Do
                End If
                ' The packet type is chosen only by its total length.
                Select Case BytesRead
                    Case 5
                        ' Un pacchetto da 5 byte è un riscontro col comando
                        Select Case RxBuffer(3)
                            ' Ignored replies are still removed from the buffer at the end of the
                            ' loop.
                            Case 4
                                ' 04 30 34 -> Risposta dalla richiesta dello stato
                                ' dell'antenna 1
                                ' 04 00 04 -> Risposta dalla richiesta dello stato
                                ' dell'antenna 0
                                ' Al momento non faccio niente
                            Case 32
                                ' Dalla Wiegand arriva 020020 ma non capisco che
                                ' tipo di risposta sia. Ignoro
                            Case 2
                                ' Richiesta spegnimento del led
                                If LastAntenna = 0 Then
                                    ' Clearing the stored code lets the same badge raise RFIDRead
                                    ' again. The removal is reported for LastAntenna, the antenna
                                    ' of the latest read; this packet carries no antenna.
                                    LastCodeRead0 = New Byte(4) {}
                                Else
                                    LastCodeRead1 = New Byte(4) {}
                                End If
                                ' Antenna rimossa
                                AsyncRFIDRemoved(LastAntenna)
                            ' Any other 5-byte reply is reported as an error.
                            Case Else
                                AsyncRFIDReadErr(RxBuffer, 0, BytesRead)
                        End Select
                    Case 6
                        ' Wiegand 020004... Ignoro
                    Case 10
                        ' Un pacchetto da 10 byte è di solito un codice letto
                        If RxBuffer(1) <> 0 Then
                            ' Il secondo byte deve essere 00
                            AsyncRFIDReadErr(RxBuffer, 0, BytesRead)
                            ' Rimuovo dal buffer e sposto la testina
                            RemoveFromBuffer(RxBuffer, RxBufferLen, BytesRead)
                            Continue Do
                        End If
                        ' Byte 3 selects the antenna: &H44 is antenna 0 and &H84 is antenna 1. Any
                        ' other value is rejected.
                        If RxBuffer(3) <> &H44 AndAlso RxBuffer(3) <> &H84 Then
                            ' Antenna non supportata, scarto il dato
                            AsyncRFIDReadErr(RxBuffer, 0, BytesRead)
                            ' Rimuovo dal buffer e sposto la testina
                            RemoveFromBuffer(RxBuffer, RxBufferLen, BytesRead)
                            Continue Do
                        ElseIf RxBuffer(3) = &H44 Then
                            ' Controllo se è un codice già letto
                            If ArrayCompare(LastCodeRead0, 0, RxBuffer, 4, 5) Then
                                ' A repeated code is dropped silently. No event is raised and no
                                ' acknowledgement is sent.
                                RemoveFromBuffer(RxBuffer, RxBufferLen, BytesRead)
                                Continue Do
                            Else
                                ' Copio il codice in LastCodeRead0
                                Array.Copy(RxBuffer, 4, LastCodeRead0, 0, 5)
                                ' Memorizzo l'ultima antenna usata
                                LastAntenna = 0
                            End If
                        Else
                            ' Controllo se è un codice già letto
                            If ArrayCompare(LastCodeRead1, 0, RxBuffer, 4, 5) Then
                                RemoveFromBuffer(RxBuffer, RxBufferLen, BytesRead)
                                Continue Do
                            Else
                                ' Copio il codice in LastCodeRead1
                                Array.Copy(RxBuffer, 4, LastCodeRead1, 0, 5)
                                ' Memorizzo l'ultima antenna usata
                                LastAntenna = 1
                            End If
                        End If
                        ' Payload bytes 4..8 are the 5-byte code that CodeInfo decodes.
                        AsyncRFIDRead(RxBuffer, 4, 5, IIf(RxBuffer(3) = &H44, 0, 1))
                        ' Ogni codice letto deve ricevere una risposta
                        Dim buf(4) As Byte
                        ' The acknowledgement follows the same framing rule: length byte 2, so 2 +
                        ' 3 = 5 bytes in total.
                        buf(0) = STX
                        buf(1) = 0
                        buf(2) = 2
                        buf(3) = &H10  ' Led spento
                        ' Checksum over the first four bytes, matching the check applied to
                        ' incoming packets.
                        buf(4) = Binary.CalcXORCheck8(buf, 0, buf.Length - 1)
                        ' Sent from the receive thread, after the read event has been raised or
                        ' queued.
                        Write(buf, 0, buf.Length)
                    ' Lengths other than 5, 6 and 10 are reported as errors and then removed
                    ' below.
                    Case Else
                        ' Risposta sconosciuta
                        AsyncRFIDReadErr(RxBuffer, 0, BytesRead)
                End Select
                ' Rimuovo dal buffer e sposto la testina
                RemoveFromBuffer(RxBuffer, RxBufferLen, BytesRead)
            Loop
        End If
    End Sub

End Class
