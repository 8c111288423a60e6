Imports System.ComponentModel
Imports System.Net
Imports System.Net.NetworkInformation
Imports ArpLookup
Imports ZENMEFEN.ZLib

Module Extensions

    ''' <summary>Restituisce TRUE se il terminale specificato supporta nativamente il sensore biometrico</summary>
    <Runtime.CompilerServices.Extension> _
    Public Function FingerprintSensorAvailable(ByVal Term As ZLib.ZTerm) As Boolean
        ' The option marks a terminal without an internal sensor, hence the negation.
        Return Not Term.ReadOption(ConfigKeyEnum.cfgNOINSENSORE)
    End Function

    ''' <summary>Restituisce il riferimento alla classe DBTermInfo relativa al ZTerm fornito</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Info(Term As ZLib.ZTerm) As DBTermInfo
        ' Only an exact DBTermInfo is kept. Any other Tag, subclasses included, is replaced by an
        ' empty DBTermInfo and lost.
        If Term.Tag Is Nothing OrElse Term.Tag.GetType <> GetType(DBTermInfo) Then Term.Tag = New DBTermInfo
        Return CType(Term.Tag, DBTermInfo)
    End Function

    ''' <summary>Salva sul db i dati del terminale specificato; in realtà non salva il terminale ma le relative informazioni relative al database</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub Save(ByVal Term As ZLib.ZTerm)
        DB.SaveTerm(Term)
    End Sub

    ''' <summary>Restituisce un valore indicante se lo user specificato è uno user PWAdmin valido</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function IsPWAdminUser(ByVal User As UserInfo) As Boolean
        ' Both codes are accepted.
        Return User.Code = "677789" OrElse User.Code = "67778"
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetByCode(ByVal List As ZLib.ZTermList, ByVal Code As String, Optional ByVal ExcludeTerm As ZLib.ZTerm = Nothing) As ZLib.ZTerm
        For Each Term In List
            ' Codes match ignoring case; the first match wins. ExcludeTerm is compared by
            ' reference, so a term being edited can be skipped when checking that its code is
            ' unique.
            If Term IsNot ExcludeTerm AndAlso String.Compare(Info(Term).Code, Code, True) = 0 Then Return Term
        Next
        Return Nothing
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ContainsCode(ByVal List As ZLib.ZTermList, ByVal Code As String, Optional ByVal ExcludeTerm As ZLib.ZTerm = Nothing) As Boolean
        Return GetByCode(List, Code, ExcludeTerm) IsNot Nothing
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetByDBID(ByVal List As ZLib.ZTermList, ByVal ID As Integer, Optional ByVal ExcludeTerm As ZLib.ZTerm = Nothing) As ZLib.ZTerm
        For Each Term In List
            ' Info attaches an empty DBTermInfo to any term that lacks one, so this lookup can
            ' change Tag.
            If Term IsNot ExcludeTerm AndAlso Info(Term).ID = ID Then Return Term
        Next
        Return Nothing
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ContainsID(ByVal List As ZLib.ZTermList, ByVal ID As Integer, Optional ByVal ExcludeTerm As ZLib.ZTerm = Nothing) As Boolean
        Return GetByDBID(List, ID, ExcludeTerm) IsNot Nothing
    End Function

    ''' <summary>Tenta di rilevare il MAC address del terminale specificato, risolvendo il suo IP tramite tabella ARP di Windows. In caso di errore, invece di sollevare un'eccezione, tenta di rilevarlo leggendo il dispositivo direttamente con connect, se questo è connesso</summary>
    <Runtime.CompilerServices.Extension> _
    Public Function TryToGetAndSaveMacAddress(ByVal Term As ZLib.ZTerm, Optional ByVal SaveTerm As Boolean = True, Optional ByVal ThrowExceptionIfError As Boolean = False) As Boolean
        'nota: salva SEMPRE sul DB il MAC address
        Dim IP As IPAddress = Nothing, MAC As PhysicalAddress = Nothing
        ' Without ARP support IP stays Nothing and only the direct read below is tried.
        If Arp.IsSupported Then
            IP = GetIPAddress(Term)
            ' A terminal that is neither UDP nor TCP returns here, before anything is saved.
            If IP Is Nothing Then Return False
            Try
                MAC = Arp.Lookup(IP)
            Catch ex As Win32Exception
                MAC = Nothing
            End Try
        End If
        If MAC Is Nothing Then
            'Se non è riuscito a determinare il MAC address tramite ARP table (questo accade se, a causa della frammentazione delle subnet, l'indirizzo IP del device è cambiato senza che il PC lo debba subire in qualche maniera, e dunque la tabella arp è rimasta invariata):
            'si connette direttamente al dispositivo, se possibile, e tenta di leggere il MAC address direttamente da esso; se è connesso, comunque, ne legge l'indirizzo MAC per purr così salvarlo
            Dim WasConnected As Boolean = False
            If Not Term.Connected Then
                ' WasConnected marks a connection opened here, so only that one is closed
                ' afterwards and a caller's connection stays open.
                If Term.Connect(0) = ConnectResult.OK Then WasConnected = True
            End If
            If Term.Connected Then
                'se è connesso, legge successivamente il MAC address
                Dim S As String = Term.ReadConfig(ConfigKeyEnum.cfgMACADDRESS)
                ' An empty or missing config value leaves MAC as Nothing.
                If S IsNot Nothing AndAlso S.Length > 0 Then MAC = New PhysicalAddress(Binary.GetByteArray(S))
                If WasConnected Then Term.Disconnect(False)
            End If
        End If
        If MAC Is Nothing Then
            If ThrowExceptionIfError Then
                ' IP is Nothing when ARP is unsupported, so the message shows the placeholder.
                Dim SIP As String = If(IP IsNot Nothing, IP.ToString, "<senza_ip>")
                Throw New ApplicationException(String.Format("Non è stato possibile risolvere il MAC address del terminale {0}", SIP))
            Else
                'Aggiunge comunque anche un indirizzo vuoto: servirà per, se eseguito via SERV.EXE, rilevare automaticamnte il nuovo IP quando il vecchio IP non sarà raggiungibile, accelerando il processo, e aggiungendo all'EventLog l'informazione di tale nuovo IP, che è comunque necessaria per individuare il dispositivo fisicamente
                MAC = PhysicalAddress.None
            End If
        End If
        ' A known address is never overwritten by None. E.g. stored address with failed lookup
        ' keeps the stored one; no stored address with failed lookup stores None.
        If Info(Term).MACAddress Is Nothing OrElse (MAC IsNot Nothing AndAlso Not MAC.Equals(PhysicalAddress.None)) Then Info(Term).MACAddress = MAC 'se detectato correttamente il nuovo MACa address; oppure, se prima non era definito, lo aggiunge comunque, anche se non rilevato (vedi sopra)
        ' Reached on success and on failure alike, unless an exception was thrown above.
        If SaveTerm Then Save(Term)
        ' True only when a real address was found, not the None placeholder.
        Return MAC IsNot Nothing AndAlso MAC IsNot PhysicalAddress.None
    End Function

    ''' <summary>Tenta di "fixare" il problema dell'aggiornamento dell'indirizzo IP quando viene aggiornato il database, pur essendo il terminale fisico raggiungibile a un indirizzo di rete differente; con questo sistema, inviando una richiesta (asincrona) su tutta la subnet, riesce a rilevare il terminale desiderato, a "sapere su quale IP è raggiungibile fisicamente", e quindi a riaggiornare il database. Se invece l'IP non è stato modificato (o non modificabile), restituisce == AcceptSameOldIP (quindi False, a meno che non sia stato forzato il contrario)</summary>
    <Runtime.CompilerServices.Extension> _
    Public Function TryToGetUpdatedIPAddress(ByVal Term As ZLib.ZTerm, Optional ByVal AcceptSameOldIP As Boolean = False) As Boolean
        'nota: salva SEMPRE sul DB;  
        If Info(Term).MACAddress Is Nothing OrElse Info(Term).MACAddress.Equals(PhysicalAddress.None) Then Return False 'il MAC address DEVE essere impostato, altrimenti non può neppure tentare di rilevare il nuovo IP
        Dim MAC As PhysicalAddress = Nothing
        ' Without a real stored MAC there is nothing to match the discovered devices against.
        Using Disc As New ZTermsDiscoverer(Nothing, ZTermUDP.StandardPort)
            AddLog(EventType.Info, Term, "Tentativo di acquisizione del nuovo indirizzo IP del terminale MAC: " & Info(Term).MACAddress.ToString)
            AddLog(EventType.Info, "Inizio rilevazione dispositivi presenti nella subnet...")
            ' Replaces DiscoveredDevices with this scan's result.
            DiscoveredDevices = New DeviceNetworkList(Disc.Discover(3000))
            For Each D In DiscoveredDevices
                AddLog(EventType.Info, "  Rilevato endpoint: " & D.EndPoint.ToString & ". Ricerco MAC address...")
                ' Devices with no ARP entry are logged and skipped.
                If Arp.TryLookup(D.EndPoint.Address, MAC) Then
                    AddLog(EventType.Info, "  MAC address rilevato: " & MAC.ToString & ". Comparo con il terminale desiderato...")
                    ' Devices whose MAC differs are skipped without a log line.
                    If MAC.Equals(Info(Term).MACAddress) Then
                        'se i MAC address collimano, allora potrebbe essere il terminale cercato (poco probabile non lo fosse, ma comunque)
                        Dim OldIP As IPAddress = GetIPAddress(Term)
                        ' The terminal has no IP, so every later match would end here too; the
                        ' loop ends with False.
                        If OldIP Is Nothing Then
                            AddLog(EventType.Info, "  IP non rilevabile dal terminale del DB. Terminale non IP?")
                            Continue For 'prossimo device...
                        End If
                        ' The first device with a matching MAC decides the result.
                        If Not OldIP.Equals(D.EndPoint.Address) Then
                            'se l'IP acquisito è differente rispetto all'ultimo salvato sul DB
                            SetIPAddress(Term, D.EndPoint.Address)
                            ' Saved only on this path; the other paths save nothing.
                            Save(Term)
                            AddLog(EventType.Info, "  IP modificato! Nel DB era " & OldIP.ToString() & ", nuovo IP è " & D.EndPoint.Address.ToString)
                            Return True '(che poi comunque sarebbe meglio confrontare realmente con l'IP corrente e non quello salvato nel DB, ma - xò - dovrebbero essere uguali, altrimenti non avrebbe neppure potuto connettersi a pagina 0)
                        Else
                            AddLog(EventType.Info, "  IP non modificato, non è cambiato")
                            'restituisce TRUE, tenendo conto di AcceptSameOldIP, perchè non avendo comunque IP migliori l'utente potrà ritentare di connettersi
                            Return AcceptSameOldIP
                        End If
                    End If
                Else
                    AddLog(EventType.Info, "  MAC address non rilevato")
                End If
            Next
            ' No device with the stored MAC answered, so the DB is unchanged.
            Return False
        End Using
    End Function

    <Runtime.CompilerServices.Extension> _
    Public Function GetIPAddress(ByVal Term As ZLib.ZTerm) As IPAddress
        ' The type check is exact: subclasses of ZTermUDP or ZTermTCP get Nothing.
        If Term.GetType Is GetType(ZTermUDP) Then
            Return CType(Term, ZTermUDP).IPAddress
        ElseIf Term.GetType Is GetType(ZTermTCP) Then
            Return CType(Term, ZTermTCP).IPAddress
        End If
        Return Nothing
    End Function

    <Runtime.CompilerServices.Extension> _
    Public Sub SetIPAddress(ByVal Term As ZLib.ZTerm, ByVal NewIP As IPAddress)
        ' Same exact type check; any other terminal type is silently left unchanged.
        If Term.GetType Is GetType(ZTermUDP) Then
            CType(Term, ZTermUDP).IPAddress = NewIP
        ElseIf Term.GetType Is GetType(ZTermTCP) Then
            CType(Term, ZTermTCP).IPAddress = NewIP
        End If
    End Sub

End Module
