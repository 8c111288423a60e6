' Keeps the program's shared list of terminals and everything that changes it: lookups filtered by
' push mode, IP address or MAC address, adding, removing and renaming terminals, and downloading a
' terminal's data from the web service. Each change updates Devices, then the main form's list
' view when MainFrm exists, then the database through DB, and is logged. AddDevice may connect to
' a non-push terminal to read its ID and to write a new unique code before the terminal is stored.
' PIN requests raised by any added terminal come to Term_PinRequest, which moves them onto the UI
' thread.
Imports System.Net
Imports System.Net.Sockets
Imports System.Net.NetworkInformation
Imports ZENMEFEN.WinForms.ZLib
Imports ZENMEFEN.ZLib

Module Terms

    ''' <summary>
    ''' Shared by every method here; it is the only list that duplicate-endpoint and code checks
    ''' look at, so a terminal held only in the database is not seen by them.
    ''' </summary>
    Public Devices As New ZTermList
    Private Delegate Sub Term_PinRequestDelegate(sender As Object, e As PinRequestEventArgs)
    ''' <summary>
    ''' A typed delegate kept in a field so Term_PinRequest can pass itself to Control.Invoke when
    ''' it is raised off the UI thread.
    ''' </summary>
    Private Term_PinRequestMarshaller As Term_PinRequestDelegate = AddressOf Term_PinRequest

#Region " Get terms "

    Public Function GetActiveDevices(Optional FilterPush As TriState = TriState.UseDefault, Optional FilterValidIP As TriState = TriState.UseDefault) As ZTermList

        Dim Ret As New ZTermList
        For Each d As ZTerm In Terms.Devices

            If d.Info.Active Then

                'Checks filter push param if specified
                If FilterPush = TriState.UseDefault OrElse
                    ((FilterPush = TriState.False AndAlso d.Info.IsPush = False) OrElse
                    (FilterPush = TriState.True AndAlso d.Info.IsPush = True)) Then

                    'Checks filter valid ip param if specified
                    If FilterValidIP = TriState.UseDefault OrElse
                        ((FilterValidIP = TriState.False AndAlso d.GetIPAddress.ToString = "0.0.0.0") OrElse (FilterValidIP = TriState.True AndAlso d.GetIPAddress.ToString <> "0.0.0.0")) Then

                        Ret.Add(d)

                    End If

                End If

            End If

        Next
        Return Ret

    End Function

    ''' <summary>
    ''' Unlike GetActiveDevices, this and the next two lookups ignore the Active flag.
    ''' </summary>
    Public Function GetNonPushDevices() As ZTermList

        Dim Ret As New ZTermList
        For Each d As ZTerm In Terms.Devices
            If Not d.Info.IsPush Then
                Ret.Add(d)
            End If
        Next
        Return Ret

    End Function

    Public Function GetPushDevices() As ZTermList

        Dim Ret As New ZTermList
        For Each d As ZTerm In Terms.Devices
            If d.Info.IsPush Then
                Ret.Add(d)
            End If
        Next
        Return Ret

    End Function

    Public Function GetWithValidIPAddressDevices() As ZTermList

        Dim Ret As New ZTermList
        For Each d As ZTerm In Terms.Devices
            Dim IP As IPAddress = d.GetIPAddress
            ' A Nothing address and the all-zero address are both left out.
            If IP IsNot Nothing AndAlso IP.ToString <> "0.0.0.0" Then
                Ret.Add(d)
            End If
        Next
        Return Ret

    End Function

    ''' <summary>
    ''' Returns the first terminal with an equal MAC address, or Nothing. Terminals with no MAC
    ''' stored are skipped rather than compared.
    ''' </summary>
    Public Function GetByMACAddress(MAC As PhysicalAddress) As ZTerm

        For Each d As ZTerm In Terms.Devices
            If d.Info.MACAddress IsNot Nothing AndAlso d.Info.MACAddress.Equals(MAC) Then Return d
        Next
        Return Nothing

    End Function

#End Region

#Region " Add/Remove "

    ''' <summary>
    ''' The type check is exact, so only ZTermUDP and ZTermTCP instances are compared by endpoint;
    ''' any other type gives False. The endpoint is then looked up among both kinds, so a UDP and a
    ''' TCP terminal on the same IP and port count as the same device.
    ''' </summary>
    Friend Function ContainsDevice(Term As ZTerm) As Boolean

        If Term.GetType Is GetType(ZTermUDP) Then

            Return ContainsDevice(DirectCast(Term, ZTermUDP).EndPoint)

        ElseIf Term.GetType Is GetType(ZTermTCP) Then

            Return ContainsDevice(DirectCast(Term, ZTermTCP).EndPoint)

        Else

            Return False

        End If

    End Function

    Friend Function ContainsDevice(EndPoint As IPEndPoint) As Boolean

        For Each T As ZTerm In Terms.Devices
            If T.GetType Is GetType(ZTermUDP) Then
                If DirectCast(T, ZTermUDP).EndPoint.Equals(EndPoint) Then Return True
            ElseIf T.GetType Is GetType(ZTermTCP) Then
                If DirectCast(T, ZTermTCP).EndPoint.Equals(EndPoint) Then Return True
            End If
        Next
        Return False

    End Function

    Friend Sub AddDevice(Item As ZTerm, Optional WriteToLog As Boolean = True, Optional ConnectToDevice As Boolean = True)

        Dim DuplicateCode As Boolean = False
        ' A terminal already known by endpoint or by reference is ignored without any message or
        ' log entry.
        If Not ContainsDevice(Item) AndAlso Not Devices.Contains(Item) Then

            ' Subscribed only after the duplicate check, so each terminal in Devices has exactly
            ' one handler, which RemoveDevice takes off again.
            AddHandler Item.PinRequest, AddressOf Term_PinRequest

            'Recupero nome, seriale e numero di serie (solo dispositivi non in modalità push) (terminale connesso)
            If ConnectToDevice AndAlso Not Item.Info.IsPush Then
                'controllo dati da recuperare
                If (False = Item.NameRequested) OrElse (False = Item.CustomValueRequested("ID")) Then
                    Try
                        'per ora leggo solo l'ID che serve per altre routine, se servono altri dati 
                        'utilizzare una routine più specifica o utilizzare ReadAllData()
                        Item.ReadAllData(True, , {"ID"})
                    Catch ex As Exception
                        ' With AutoClose set no dialog is shown, so an unattended run is not
                        ' blocked. The same choice is made in the catch blocks below.
                        If Not StartParams.AutoClose Then
                            ElabEx(ex, "Errore lettura dati dal terminale " & Item.StandardName)
                        Else
                            AddLog(EventType.Error, "Errore lettura dati dal terminale " & Item.StandardName, ex)
                        End If
                    End Try
                End If
            End If

            'Se non è push controllo se il suo codice è già utilizzato
            If Not Item.Info.IsPush AndAlso Item.DeviceID <> Item.Info.Code Then Item.Info.Code = Item.DeviceID
            ' The code read from the terminal wins over the stored one. It is replaced when
            ' another terminal in the list has it or when it is empty.
            If Not Item.Info.IsPush Then
                DuplicateCode = ContainsCode(Devices, Item.Info.Code, Item)
                If DuplicateCode OrElse Item.Info.Code = "" Then
                    If DuplicateCode AndAlso Not StartParams.AutoClose Then MessageBox.Show("Il codice del terminale " & Item.StandardName & " (" & Item.Info.Code & ") non è univoco. Sarà assegnato il nuovo codice univoco: """ & GetUnusedCode() & """.", "Codice non univoco", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ' GetUnusedCode counts up from "1", so with codes "1" and "2" taken the
                    ' terminal gets "3". The ID cache is updated so later reads of ID return the
                    ' new code without going to the device.
                    Item.Info.Code = GetUnusedCode()
                    Item.SetCustomValueCache("ID", Item.Info.Code)
                    Try
                        ' Writing DeviceID only after a successful connect sends the new code to
                        ' the terminal. When the connection fails, the code is still kept in Info
                        ' and saved below, and the user is told to set it on the terminal by hand.
                        Dim ResConnection As ConnectResult = Item.Connect()
                        If ResConnection = ConnectResult.Connected Then
                            Item.DeviceID = Item.Info.Code
                        Else
                            If DuplicateCode Then
                                If Not StartParams.AutoClose Then MessageBox.Show("Il codice del terminale " & Item.StandardName & " (" & Item.Info.Code & ") è uguale ad un altro dispositivo in mappa. E' stato assegnato il nuovo codice """ & Item.Info.Code & """ ma non è stato possibile inviarlo. Sarà necessario impostarlo anche nel terminale tramite configurazione", "Errore invio codice terminale", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Else
                                If Not StartParams.AutoClose Then MessageBox.Show("Al terminale " & Item.StandardName & " è stato assegnato il codice """ & Item.Info.Code & """ ma non è stato possibile inviarlo al terminale. Sarà necessario impostarlo anche nel terminale tramite configurazione", "Errore invio codice terminale", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            End If
                        End If
                    Catch ex As Exception
                        If Not StartParams.AutoClose Then
                            ElabEx(ex, "Errore impostazione codice """ & Item.Info.Code & """ al terminale " & Item.StandardName)
                        Else
                            AddLog(EventType.Error, "Errore impostazione codice """ & Item.Info.Code & """ al terminale " & Item.StandardName, ex)
                        End If
                    Finally
                        ' Runs on every path so the connection opened for the code change is
                        ' always closed.
                        Item.Disconnect()
                    End Try
                End If
            End If

            'Salvo
            Item.SetData(False, Item.Info.Platform, ZTerm.GetManufacturer(Item.Info.Model), Item.Info.Model, Nothing, Item.Info.SerialNumber, Item.Info.Name, Nothing)

            'MAC Address
            If ConnectToDevice AndAlso Item.Info.MACAddress Is Nothing Then
                ' Only attempted when connecting is allowed, because the address has to come from
                ' the device. ResetNullMACAddresses relies on this test, since it turns a stored
                ' empty address back into Nothing.
                Item.TryToGetAndSaveMacAddress()
            End If

            ' The terminal goes into Devices before the list view and the database. When either of
            ' those fails, the terminal stays in the list and only an error is shown.
            Try

                'Aggiunge
                Devices.Add(Item)
                If MainFrm IsNot Nothing Then MainFrm.CreateLVI(Item)
                DB.SaveTerm(Item)
                If WriteToLog Then AddLog(EventType.Info, Item, "Terminale aggiunto alla mappa. URI = " & Item.URI)

            Catch ex As Exception
                ElabEx(ex, "Errore aggiunta terminale " & Item.StandardName)
            End Try

        End If

    End Sub

    Friend Sub RemoveDevice(Item As ZTerm)

        ' Removal from the list and the handler happen only when the terminal is present, but the
        ' list view, database and log steps run in either case.
        If Devices.Contains(Item) Then

            Devices.Remove(Item)
            RemoveHandler Item.PinRequest, AddressOf Term_PinRequest

        End If

        If MainFrm IsNot Nothing Then MainFrm.RemoveLVI(Item)
        DB.RemoveTerm(Item)
        AddLog(EventType.Info, Item, "Terminale rimosso dalla mappa. URI = " & Item.URI)

    End Sub

    Friend Sub RenameDevice(Item As ZTerm)

        Dim OldName As String = ""
        ' A terminal not yet in the list is added, though its PinRequest handler is not attached
        ' here.
        If Not Devices.Contains(Item) Then

            Devices.Add(Item)

        End If

        If MainFrm IsNot Nothing Then
            Dim LVI As ListViewItem = MainFrm.GetTermLVI(Item)
            If LVI IsNot Nothing Then
                ' The old name is taken from the list view item text. Without a main form or a
                ' matching item, the log reads with an empty old name.
                OldName = LVI.Text
                LVI.Text = Item.StandardName
            End If
        End If

        DB.RenameTerm(Item)
        AddLog(EventType.Info, Item, "Terminale " & OldName & " rinominato in " & Item.StandardName)

    End Sub

#End Region

    ''' <summary>
    ''' Non-push terminals holding PhysicalAddress.None get their MAC cleared and are saved, so the
    ''' next AddDevice with connection retries the lookup. Returns how many were changed.
    ''' </summary>
    Public Function ResetNullMACAddresses() As Integer

        Dim Ret As Integer = 0
        For Each d As ZTerm In GetNonPushDevices()
            If d.Info.MACAddress IsNot Nothing AndAlso d.Info.MACAddress.Equals(PhysicalAddress.None) Then
                d.Info.MACAddress = Nothing
                d.Save()
                Ret += 1
            End If
        Next
        Return Ret

    End Function

    Public Function DownloadTermBySerialNumber(SerialNumber As String, Optional RaiseExceptionsIfError As Boolean = False) As ZTerm

        Dim Client As New AppWebService.AppWebServiceSoapClient
        Dim DevInfo As AppWebService.DeviceInfo = Nothing
        Try

            'Cerca informazioni del terminale
            DevInfo = Client.DeviceGetInfo(SerialNumber)
            If DevInfo Is Nothing Then Return Nothing

            'Crea il nuovo terminale
            Dim UDP As New ZTermUDP("0.0.0.0")
            UDP.SetData(True, DevInfo.Platform, ZTerm.GetManufacturer(DevInfo.Model), DevInfo.Model, DevInfo.FirmwareVer, DevInfo.SerialNumber, "Terminale remoto", GetUnusedCode)
            With UDP.Info
                .Code = UDP.DeviceID
                ' Colons are removed and letters upper-cased, so "aa:bb:cc:dd:ee:ff" becomes
                ' "AABBCCDDEEFF" before parsing.
                .MACAddress = PhysicalAddress.Parse(DevInfo.MacAddress.Replace(":", "").ToUpper)
                .Model = DevInfo.Model
                .Name = "Terminale remoto"
                .Platform = DevInfo.Platform
                .SerialNumber = DevInfo.SerialNumber
            End With
            UDP.Save()

            'Aggiunge
            AddDevice(UDP, , False)
            Return UDP

        Catch ex As Exception
            If RaiseExceptionsIfError Then
                Throw New ApplicationException(String.Format(My.Resources.Lang.TermDownloadError, SerialNumber), ex)
            Else
                Return Nothing
            End If
        Finally
            ' The WCF client is closed, or aborted if faulted, on every path, including the early return.
            If Client.State = System.ServiceModel.CommunicationState.Faulted Then
                Client.Abort()
            Else
                Client.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Raised by terminals, possibly from a worker thread. Invoke is synchronous, so the caller
    ''' gets e.Pin only after the dialog closes. A cancelled dialog leaves e.Pin as it was.
    ''' </summary>
    Friend Sub Term_PinRequest(sender As Object, e As PinRequestEventArgs)

        If MainFrm.InvokeRequired Then

            MainFrm.Invoke(Term_PinRequestMarshaller, sender, e)

        Else

            Dim Term As ZTerm = sender
            Using pd As New PinDialog(Term.StandardName, -1, False)
                If pd.ShowDialog = DialogResult.OK Then e.Pin = pd.SelectedPin
            End Using

        End If

    End Sub

    ''' <summary>
    ''' Returns the lowest positive number, as text, for which ContainsCode reports no match in
    ''' Devices. Passing Nothing as the third argument means no terminal is excluded from the check.
    ''' </summary>
    Public Function GetUnusedCode() As String

        Dim i As Integer = 1
        Do
            Dim S As String = i.ToString
            If Not ContainsCode(Terms.Devices, S, Nothing) Then
                Return S
            End If
            i += 1
        Loop

    End Function

End Module
