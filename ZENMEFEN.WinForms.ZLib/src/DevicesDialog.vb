Imports ZENMEFEN.ZLib

''' <summary>
''' Selezione di uno o più terminali: elenca quelli noti, ne scopre di nuovi con ZTermsDiscoverer
''' o ne accetta uno per indirizzo digitato a mano.
''' </summary>
Public Class DevicesDialog

    ''' <summary>
    ''' Protocollo dei terminali creati dalla finestra (scoperti o digitati); quelli noti restano come sono.
    ''' Default: UDP. Auto: TCP se la porta TCP risponde, altrimenti UDP.
    ''' </summary>
    Public Enum PreferredNetworkProtocolEnum
        [Default] = 0
        Auto = 1
    End Enum

#Region " Construction "
    ''' <summary>
    ''' Elenca i terminali già trovati dal discoverer.
    ''' </summary>
    Public Sub New(ByVal Discoverer As ZTermsDiscoverer, ByVal Title As String, ByVal Description As String,
                   ByVal MultiSelect As Boolean, ByVal AllowManualAddress As Boolean)
        Me.New(Title, Description, MultiSelect, False, AllowManualAddress)
        For Each EP As System.Net.IPEndPoint In Discoverer.Devices
            AddTerm(New ZTermUDP(EP), False)
        Next
    End Sub

    ''' <summary>
    ''' Elenca i terminali noti passati.
    ''' </summary>
    Public Sub New(ByVal Devices As ZTermList, ByVal Title As String, ByVal Description As String,
                   ByVal MultiSelect As Boolean, ByVal AllowManualAddress As Boolean,
                   Optional ByVal PreferredNetworkProtocol As PreferredNetworkProtocolEnum = PreferredNetworkProtocolEnum.Default)
        Me.New(Title, Description, MultiSelect, False, AllowManualAddress, PreferredNetworkProtocol)
        For Each Term As ZTerm In Devices
            AddTerm(Term, True)
        Next
    End Sub

    ''' <summary>
    ''' Lista vuota da riempire con la ricerca o a mano; i terminali di ExcludedDevices non vengono proposti.
    ''' </summary>
    Public Sub New(ByVal Title As String, ByVal Description As String,
                   ByVal MultiSelect As Boolean, ByVal AllowDiscovery As Boolean, ByVal AllowManualAddress As Boolean,
                   Optional ByVal PreferredNetworkProtocol As PreferredNetworkProtocolEnum = PreferredNetworkProtocolEnum.Default,
                   Optional ByVal ExcludedDevices As ZTermList = Nothing)
        ' questa chiamata è richiesta da Progettazione Windows Form.
        InitializeComponent()

        Me.Text = Title
        Me.DescriptionLabel.Text = Description
        Me.DevicesListView.MultiSelect = MultiSelect
        Me.DevicesListView.CheckBoxes = MultiSelect
        Me.SearchBtn.Visible = AllowDiscovery
        Me.AddressPanel.Visible = AllowManualAddress
        Me.PreferredNetworkProtocol = PreferredNetworkProtocol
        Me.ExcludedDevices = ExcludedDevices
    End Sub
#End Region

#Region " Private "
    Private PreferredNetworkProtocol As PreferredNetworkProtocolEnum
    Private ExcludedDevices As ZTermList
    Private WithEvents Discoverer As ZTermsDiscoverer
    Private KnownTerms As New Generic.List(Of ZTerm)
    Private pSelectedDevices As New ZTermList

    ' Stesso indirizzo = stesso terminale, qualunque sia il protocollo.
    Private Function IsListed(ByVal Term As ZTerm) As Boolean
        If ExcludedDevices IsNot Nothing Then
            For Each T As ZTerm In ExcludedDevices
                If String.Equals(T.Address, Term.Address, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
        End If
        For Each LVI As ListViewItem In Me.DevicesListView.Items
            If String.Equals(CType(LVI.Tag, ZTerm).Address, Term.Address, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

    Private Function AddTerm(ByVal Term As ZTerm, ByVal Known As Boolean) As ListViewItem
        If Known Then KnownTerms.Add(Term)
        Dim Model As String = If(Term.DeviceModelRequested, Term.DeviceModel, "UNKNOWN").ToUpper
        If Not Me.DevicesImageList.Images.ContainsKey(Model) Then
            Me.DevicesImageList.Images.Add(Model, Utils.GetDeviceImage(Model, Me.DevicesImageList.ImageSize.Width))
        End If
        Return Me.DevicesListView.Items.Add(New ListViewItem(Term.StandardName) With {.ImageKey = Model, .Tag = Term})
    End Function

    ' Auto: prova la connessione TCP (1 secondo).
    Private Shared Function TCPAnswers(ByVal EP As System.Net.IPEndPoint) As Boolean
        Try
            Using C As New System.Net.Sockets.TcpClient
                Return C.ConnectAsync(EP.Address, EP.Port).Wait(1000) AndAlso C.Connected
            End Using
        Catch
            Return False
        End Try
    End Function

    Private Function ResolveProtocol(ByVal Term As ZTerm) As ZTerm
        If KnownTerms.Contains(Term) OrElse PreferredNetworkProtocol <> PreferredNetworkProtocolEnum.Auto OrElse Not TypeOf Term Is ZTermUDP Then Return Term
        Dim EP As System.Net.IPEndPoint = DirectCast(Term, ZTermUDP).EndPoint
        If TCPAnswers(EP) Then Return New ZTermTCP(EP, Term)
        Return Term
    End Function

    Private Sub SearchBtn_Click(sender As Object, e As EventArgs) Handles SearchBtn.Click
        If Discoverer Is Nothing Then Discoverer = New ZTermsDiscoverer(Me)
        Discoverer.StartDiscover(3000)
    End Sub

    Private Sub Discoverer_DiscoveringStart(sender As Object, e As EventArgs) Handles Discoverer.DiscoveringStart
        Me.SearchBtn.Enabled = False
        Me.SearchBtn.Text = "Ricerca..."
    End Sub

    Private Sub Discoverer_DeviceFound(sender As Object, e As DeviceFoundEventArgs) Handles Discoverer.DeviceFound
        Dim Term As New ZTermUDP(e.EndPoint)
        If Not IsListed(Term) Then AddTerm(Term, False)
    End Sub

    Private Sub Discoverer_DiscoveringEnd(sender As Object, e As EventArgs) Handles Discoverer.DiscoveringEnd
        Me.SearchBtn.Enabled = True
        Me.SearchBtn.Text = "Cerca terminali"
    End Sub

    Private Sub AddAddressBtn_Click(sender As Object, e As EventArgs) Handles AddAddressBtn.Click
        Dim Term As ZTermUDP
        Try
            ' L'indirizzo ("HOST" o "HOST:PORTA") è verificato dal terminale stesso; vuoto è rifiutato.
            If Me.AddressTextBox.Text.Trim = "" Then Throw New ArgumentException("Address not specified")
            Term = New ZTermUDP(Me.AddressTextBox.Text.Trim)
            Dim EP As System.Net.IPEndPoint = Term.EndPoint
        Catch ex As Exception
            MessageBox.Show("Indirizzo non valido: " & ex.Message, "Indirizzo", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End Try
        If IsListed(Term) Then
            MessageBox.Show("Il terminale è già presente.", "Indirizzo", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        Dim LVI As ListViewItem = AddTerm(Term, False)
        LVI.Checked = True
        LVI.Selected = True
        LVI.EnsureVisible()
        Me.AddressTextBox.Clear()
    End Sub

    Private Sub AddressTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles AddressTextBox.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            e.SuppressKeyPress = True
            Me.AddAddressBtn.PerformClick()
        End If
    End Sub

    Private Sub DevicesListView_DoubleClick(sender As Object, e As EventArgs) Handles DevicesListView.DoubleClick
        If Not Me.DevicesListView.CheckBoxes Then Me.OKBtn.PerformClick()
    End Sub

    Private Sub OKBtn_Click(sender As Object, e As EventArgs) Handles OKBtn.Click
        Dim Items As IList = If(Me.DevicesListView.CheckBoxes, CType(Me.DevicesListView.CheckedItems, IList), Me.DevicesListView.SelectedItems)
        If Items.Count = 0 Then
            MessageBox.Show("Seleziona almeno un terminale.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        Me.Cursor = Cursors.WaitCursor
        pSelectedDevices = New ZTermList
        For Each LVI As ListViewItem In Items
            pSelectedDevices.Add(ResolveProtocol(CType(LVI.Tag, ZTerm)))
        Next
        Me.Cursor = Cursors.Default
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub CancelBtn_Click(sender As Object, e As EventArgs) Handles CancelBtn.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub DevicesDialog_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Ferma una ricerca ancora in corso.
        If Discoverer IsNot Nothing Then
            Discoverer.Dispose()
            Discoverer = Nothing
        End If
    End Sub
#End Region

#Region " Selezione "
    ''' <summary>
    ''' Spunta tutti i terminali elencati (selezione multipla).
    ''' </summary>
    Public Sub CheckAll()
        For Each LVI As ListViewItem In Me.DevicesListView.Items
            LVI.Checked = True
        Next
    End Sub

    ''' <summary>
    ''' Terminali scelti alla conferma (vuota se la finestra è stata annullata).
    ''' </summary>
    Public ReadOnly Property SelectedDevices As ZTermList
        Get
            Return pSelectedDevices
        End Get
    End Property

    ''' <summary>
    ''' Primo terminale scelto, o Nothing.
    ''' </summary>
    Public ReadOnly Property SelectedDevice As ZTerm
        Get
            If pSelectedDevices.Count = 0 Then Return Nothing
            Return pSelectedDevices(0)
        End Get
    End Property
#End Region

End Class
