Imports ZENMEFEN.Networking

Namespace Networking

  ''' <summary>Subnet IP</summary>
  Public Class Subnet

#Region "Campi"

    ''' <summary>
    ''' pSubnetAddress holds pBaseIPAddress And pSubnetMask and is recomputed only by
    ''' CalcSubnetAddress.
    ''' </summary>
    Private pBaseIPAddress, pSubnetMask As UInt32
    Private GatewayPresent As Boolean = False
    Private pGateway As UInt32
    Private pSubnetAddress As UInt32

#End Region

#Region "Costruttori"

    ''' <summary>Inizializza una nuova subnet</summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Inizializza una nuova subnet sulla base della stringa di configurazione
    ''' specificata
    ''' </summary>
    ''' <param name="Str">
    ''' Una stringa di configurazione può essere costituita da uno dei seguenti
    ''' pattern, con gli elementi separati da uno spazio:
    ''' <para>
    ''' IndirizzoBase SubnetMask<br/>
    ''' IndirizzoBase SubnetMask Gateway<br/>
    ''' IndirizzoBase/NumeroBitsConsecutivi<br/>
    ''' IndirizzoBase/NumeroBitsConsecutivi Gateway
    ''' </para>
    ''' <para>
    ''' Qualsiasi altro pattern viene considerato un errore di configurazione.
    ''' </para>
    ''' </param>
    Public Sub New(ByVal Str As String)
      ' A '/' at index 0 does not count, so such text goes to the mask branch and fails to parse.
      Dim separ As Integer = Str.IndexOf("/")
      If separ > 0 Then
        ' Elements are split on single spaces. Trimming does not remove empty elements, so a
        ' double space changes the count and throws.
        Dim n As String() = Str.Trim.Split(" "c)
        Dim t As Integer
        For t = 0 To n.Length - 1
          n(t) = n(t).Trim
        Next
        Dim s As String() = n(0).Split("/"c)
        For t = 0 To s.Length - 1
          s(t) = s(t).Trim
        Next
        Select Case n.Length
          Case 1
            BaseIPAddress = System.Net.IPAddress.Parse(s(0))
            ' CByte throws OverflowException for a prefix above 255.
            SlashNotationSubnetmask = CByte(Integer.Parse(s(1)))
          Case 2
            BaseIPAddress = System.Net.IPAddress.Parse(s(0))
            SlashNotationSubnetmask = CByte(Integer.Parse(s(1)))
            Gateway = System.Net.IPAddress.Parse(n(1))
          Case Else
            Throw New ArgumentException("Subnet """ & Str & """ con notazione non riconosciuta / non supportata")
        End Select
      Else
        Dim n As String() = Str.Trim.Split(" "c)
        For t As Integer = 0 To n.Length - 1
          n(t) = n(t).Trim
        Next
        Select Case n.Length
          Case 2
            BaseIPAddress = System.Net.IPAddress.Parse(n(0))
            SubnetMask = System.Net.IPAddress.Parse(n(1))
          Case 3
            BaseIPAddress = System.Net.IPAddress.Parse(n(0))
            SubnetMask = System.Net.IPAddress.Parse(n(1))
            Gateway = System.Net.IPAddress.Parse(n(2))
          Case Else
            Throw New ArgumentException("Subnet """ & Str & """ con notazione non riconosciuta / non supportata")
        End Select
      End If
      ' Recomputes pSubnetAddress once all parts have been set.
      CalcSubnetAddress()
    End Sub

    ''' <summary>
    ''' Inizializza una nuova subnet
    ''' </summary>
    ''' <param name="BaseIPAddress">Indirizzo base</param>
    ''' <param name="SubnetMask">Maschera di Indirizzo</param>
    Public Sub New(ByVal BaseIPAddress As System.Net.IPAddress, _
                   ByVal SubnetMask As System.Net.IPAddress)
      Me.New(BaseIPAddress, SubnetMask, Nothing)
    End Sub

    ''' <summary>
    ''' Inizializza una nuova subnet
    ''' </summary>
    ''' <param name="BaseIPAddress">Indirizzo base</param>
    ''' <param name="SubnetMask">Maschera di Indirizzo</param>
    ''' <param name="Gateway">Indirizzo del gateway</param>
    Public Sub New(ByVal BaseIPAddress As System.Net.IPAddress, _
                   ByVal SubnetMask As System.Net.IPAddress, _
                   ByVal Gateway As System.Net.IPAddress)
      If BaseIPAddress IsNot Nothing Then pBaseIPAddress = BaseIPAddress.ToInteger Else pBaseIPAddress = 0
      ' No mask means all 32 bits set, a single-host subnet whose Range is just the base address.
      If SubnetMask IsNot Nothing Then pSubnetMask = SubnetMask.ToInteger Else pSubnetMask = Binary.GetUnsignedValue(New Byte() {&HFF, &HFF, &HFF, &HFF})
      If Gateway IsNot Nothing Then
        pGateway = Gateway.ToInteger
        GatewayPresent = pGateway <> 0
      Else
        pGateway = 0
        GatewayPresent = False
      End If
      CalcSubnetAddress()
    End Sub

#End Region

#Region "Proprietà"

    ''' <summary>Indica se la subnet è vuota</summary>
    Public ReadOnly Property IsEmpty() As Boolean
      Get
        ' Only the base address decides emptiness. The mask is ignored.
        Return pBaseIPAddress = 0
      End Get
    End Property

    ''' <summary>Indirizzo base</summary>
    Public Property BaseIPAddress() As System.Net.IPAddress
      Get
        Return pBaseIPAddress.FromInteger
      End Get
      Set(ByVal Value As System.Net.IPAddress)
        pBaseIPAddress = Value.ToInteger
        CalcSubnetAddress()
      End Set
    End Property

    ''' <summary>maschera di Indirizzo in notazione dotted decimal</summary>
    Public Property SubnetMask() As System.Net.IPAddress
      Get
        Return pSubnetMask.FromInteger
      End Get
      Set(ByVal Value As System.Net.IPAddress)
        pSubnetMask = Value.ToInteger
        CalcSubnetAddress()
      End Set
    End Property

    ''' <summary>
    ''' Maschera di Indirizzo espressa in numero di bit consecutivi,
    ''' notazione slash
    ''' </summary>
    Public Property SlashNotationSubnetmask() As Byte
      Get
        Dim b As Byte = 0
        ' Counts set bits in any position, so a non-contiguous mask still gives just its bit
        ' count.
        For t As Byte = 0 To 31
          If Binary.GetBit(pSubnetMask, t) Then b += 1
        Next
        Return b
      End Get
      Set(ByVal Value As Byte)
        ' Sets positions 32 - Value through 31 and clears the rest. For example, 24 sets positions
        ' 8 to 31. pSubnetAddress is then recomputed.
        pSubnetMask = 0
        For t As Integer = 32 - Value To 31
          pSubnetMask = Binary.SetBit(pSubnetMask, CByte(t), True)
        Next
        CalcSubnetAddress()
      End Set
    End Property

    ''' <summary>Indirizzo IP del gateway; Nothing se non specificato</summary>
    Public Property Gateway() As System.Net.IPAddress
      Get
        If GatewayPresent Then Return pGateway.FromInteger Else Return Nothing
      End Get
      Set(ByVal Value As System.Net.IPAddress)
        If Value IsNot Nothing Then
          pGateway = Value.ToInteger
          GatewayPresent = True
        Else
          pGateway = 0
          GatewayPresent = False
        End If
      End Set
    End Property

    ''' <summary>Indirizzo di Broadcast della subnet</summary>
    Public ReadOnly Property SubnetBroadcastAddress() As System.Net.IPAddress
      Get
        Dim v As UInt32 = pBaseIPAddress
        ' Sets the 32 - prefix lowest positions of the base address. Prefix 24 sets positions 7
        ' down to 0. The prefix is the set-bit count from SlashNotationSubnetmask.
        For t As Integer = 31 - SlashNotationSubnetmask To 0 Step -1
          v = Binary.SetBit(v, CByte(t), True)
        Next
        Return v.FromInteger
      End Get
    End Property

#End Region

#Region "Metodi"

    Private Sub CalcSubnetAddress()
      pSubnetAddress = pBaseIPAddress And pSubnetMask
    End Sub

    ''' <summary>
    ''' Controlla che l'indirizzo IP specificato sia contenuto nella subnet
    ''' </summary>
    ''' <param name="IP">Indirizzo IP</param>
    Public Function IsInside(ByVal IP As System.Net.IPAddress) As Boolean
      Return (IP.ToInteger And pSubnetMask) = pSubnetAddress
    End Function

    ''' <summary>Restituisce la range di indirizzo della subnet</summary>
    Public ReadOnly Property Range() As IPAddressRange
      Get
        Return New IPAddressRange(pSubnetAddress.FromInteger, (pSubnetAddress Or Not pSubnetMask).FromInteger)
      End Get
    End Property

    ''' <summary>Rappresentazione stringa della subnet</summary>
    Public Overrides Function ToString() As String
      Return ToString(True)
    End Function

    ''' <summary>Rappresentazione stringa della subnet</summary>
    Public Overloads Function ToString(ByVal SlashNotationSubnetmask As Boolean) As String
      If SlashNotationSubnetmask Then
        ' TrimEnd drops the trailing space when there is no gateway. The base address, not the
        ' network address, is written, so the text parses back to the same subnet.
        Return String.Format("{0}/{1} {2}", BaseIPAddress.ToString, Me.SlashNotationSubnetmask, If(GatewayPresent, Gateway.ToString, "")).TrimEnd
      Else
        Return String.Format("{0} {1} {2}", BaseIPAddress.ToString, SubnetMask.ToString, If(GatewayPresent, Gateway.ToString, "")).TrimEnd
      End If
    End Function

#End Region

  End Class

End Namespace
