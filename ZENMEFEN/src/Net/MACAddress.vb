Imports ZENMEFEN.Networking

Namespace Networking

  ''' <summary>Indirizzo fisico di un dispositivo</summary>
  <Serializable()> _
  Public Class MACAddress
    Implements IEquatable(Of MACAddress), IEquatable(Of Byte()), IEquatable(Of String)

#Region "Campi"

    ''' <summary>
    ''' Nothing or zero length means empty. The constructors and the Value setter copy their input.
    ''' </summary>
    Private Bytes() As Byte

    'http://msdn.microsoft.com/en-us/library/aa366358%28v=VS.85%29.aspx

    Private Const MAXLEN_PHYSADDR As Integer = 8
    Private Const ERROR_INSUFFICIENT_BUFFER As Integer = 122

    ''' <summary>
    ''' Returns 0 on success. PhyAddrLen goes in as the buffer size and comes back set by the call.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("iphlpapi.dll", EntryPoint:="SendARP")> _
    Private Shared Function SendARP(ByVal DestIP As UInt32, ByVal SrcIP As UInt32, ByVal pMacAddr As Byte(), ByRef PhyAddrLen As Integer) As Integer
    End Function

    ''' <summary>
    ''' Field order and sizes must match the native ARP table row. That is 4 + 4 + 8 + 4 + 4 = 24
    ''' bytes, the stride used when reading rows. The eight single-byte fields hold the inline
    ''' MAXLEN_PHYSADDR-byte address.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
    <CLSCompliant(False)>
    Private Structure MIB_IPNETROW
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U4)>
      Public dwIndex As UInt32        '/* interface index */
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U4)>
      Public dwPhysAddrLen As UInt32  '/* physical address length */
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)>
      Public mac0 As Byte             '/* physical MAC address */
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)>
      Public mac1 As Byte             '/* physical MAC address */
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)>
      Public mac2 As Byte             '/* physical MAC address */
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)>
      Public mac3 As Byte             '/* physical MAC address */
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)>
      Public mac4 As Byte             '/* physical MAC address */
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)>
      Public mac5 As Byte             '/* physical MAC address */
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)>
      Public mac6 As Byte             '/* physical MAC address */
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)>
      Public mac7 As Byte             '/* physical MAC address */
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U4)>
      Public dwAddr As UInt32         '/* ip address */
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U4)>
      Public dwType As UInt32         '/* MIB_IPNET_TYPE_XXX */
    End Structure
    <System.Runtime.InteropServices.DllImport("iphlpapi.dll", EntryPoint:="GetIpNetTable")> _
    Private Shared Function GetIpNetTable( _
        ByVal pIpNetTable As IntPtr,
        ByRef pdwSize As Integer,
        ByVal bOrder As Boolean) As Int32
    End Function

    ''' <summary>
    ''' Shared by all lookups and replaced as a whole on each refresh. Keys are IPAddress.ToString
    ''' text, so lookups must use that same form.
    ''' </summary>
    Private Shared ARPCache As New Dictionary(Of String, MACAddress)
    ''' <summary>
    ''' MinValue marks a table that has never been loaded.
    ''' </summary>
    Private Shared ARPCacheRefreshDate As Date = Date.MinValue

#End Region

#Region "Costruttori"

    ''' <summary>Inizializza un indirizzo MAC vuoto</summary>
    Public Sub New()
    End Sub

    ''' <summary>Inizializza un indirizzo MAC</summary>
    ''' <param name="MACAddress">Indirizzo</param>
    Public Sub New(ByVal MACAddress As String)
      Bytes = Binary.GetByteArray(MACAddress)
    End Sub

    ''' <summary>Inizializza un indirizzo MAC</summary>
    ''' <param name="MACAddress">Indirizzo</param>
    Public Sub New(ByVal MACAddress As Byte())
      ReDim Bytes(0 To MACAddress.Length - 1)
      Array.Copy(MACAddress, Bytes, MACAddress.Length)
    End Sub

#End Region

#Region "Proprietà"

    ''' <summary>Indirizzo fisico in byte</summary>
    Public Property Value() As Byte()
      Get
        ' Returns this array itself, not a copy, so a caller who changes it changes the instance.
        Return Bytes
      End Get
      Set(ByVal Value() As Byte)
        ReDim Bytes(0 To Value.Length - 1)
        Array.Copy(Value, Bytes, Value.Length)
      End Set
    End Property

    ''' <summary>
    ''' Valore è vera quando non sono mai stati forniti byte: ad esempio
    ''' dopo il costruttore senza parametri
    ''' </summary>
    Public ReadOnly Property IsEmpty() As Boolean
      Get
        Return Bytes Is Nothing OrElse Bytes.Length = 0
      End Get
    End Property

#End Region

#Region "Metodi"

    ''' <summary>Rende empty l'indirizzo</summary>
    Public Sub Clear()
      Bytes = Nothing
    End Sub

    ''' <summary>Rappresentazione hex in stringa</summary>
    Public Overrides Function ToString() As String
      Return ToString("-")
    End Function

    ''' <summary>Rappresentazione hex in stringa con separatore</summary>
    Public Overloads Function ToString(ByVal Separator As String) As String
      Return Binary.GetHexStr(Bytes, Separator)
    End Function

    ''' <summary>
    ''' Restituisce il risultato dell'uguaglianza tra oggetti
    ''' </summary>
    Public Overloads Shared Function Equals(ByVal ObjA As Object, _
                                            ByVal ObjB As Object) As Boolean
      Static Type_MACAddress As Type = GetType(MACAddress)
      Static Type_ByteArray As Type = GetType(Byte())
      Static Type_String As Type = GetType(String)
      ' Only one side being Nothing means unequal, so an empty MACAddress compared with Nothing
      ' gives False.
      If ObjA Is Nothing AndAlso ObjB IsNot Nothing OrElse _
         ObjA IsNot Nothing AndAlso ObjB Is Nothing Then Return False ' uno è null ma non l'altro
      If ObjA Is Nothing AndAlso ObjB Is Nothing Then Return True ' entrambi null
      Dim tA As Type = ObjA.GetType
      Dim BytesA() As Byte
      ' Types must match exactly. A derived class or any other type throws ArgumentException
      ' instead of returning False, also through Equals(Object).
      If tA Is Type_MACAddress Then
        With CType(ObjA, MACAddress)
          ' An empty instance counts as no bytes. Two empty ones are equal, but an empty one does
          ' not equal a zero-length Byte().
          If .IsEmpty Then BytesA = Nothing Else BytesA = .Value
        End With
      ElseIf tA Is Type_ByteArray Then
        BytesA = CType(ObjA, Byte())
      ElseIf tA Is Type_String Then
        ' Strings are compared by the bytes Binary.GetByteArray gives, not as text.
        BytesA = Binary.GetByteArray(CStr(ObjA))
      Else
        Throw New ArgumentException("ObjA is not MACAddress, Byte() or String!")
      End If
      Dim tB As Type = ObjB.GetType
      Dim BytesB() As Byte
      If tB Is Type_MACAddress Then
        With CType(ObjB, MACAddress)
          If .IsEmpty Then BytesB = Nothing Else BytesB = .Value
        End With
      ElseIf tB Is Type_ByteArray Then
        BytesB = CType(ObjB, Byte())
      ElseIf tB Is Type_String Then
        BytesB = Binary.GetByteArray(CStr(ObjB))
      Else
        Throw New ArgumentException("ObjB is not MACAddress, Byte() or String!")
      End If

      If BytesA Is Nothing AndAlso BytesB Is Nothing Then Return True ' uguaglianza tra null
      If BytesA Is Nothing OrElse BytesB Is Nothing Then Return False ' uno è null ma non l'altro
      If BytesA.Length <> BytesB.Length Then Return False ' lunghezza diversa

      For t As Integer = 0 To BytesA.Length - 1
        If BytesA(t) <> BytesB(t) Then Return False
      Next
      Return True ' sono uguali
    End Function

    ''' <summary>
    ''' Determina se il parametro è uguale all'istanza corrente
    ''' </summary>
    Public Overrides Function Equals(ByVal [other] As Object) As Boolean
      Return Equals(Me, [other])
    End Function

    ''' <summary>
    ''' Determina se il parametro è uguale all'istanza corrente
    ''' </summary>
    Public Overloads Function Equals(ByVal [other] As MACAddress) As Boolean _
      Implements IEquatable(Of MACAddress).Equals
      Return Equals(Me, [other])
    End Function

    ''' <summary>
    ''' Determina se il parametro è uguale all'istanza corrente
    ''' </summary>
    Public Overloads Function Equals(ByVal [other] As Byte()) As Boolean _
      Implements IEquatable(Of Byte()).Equals
      Return Equals(Me, [other])
    End Function

    ''' <summary>
    ''' Determina se il parametro è uguale all'istanza corrente
    ''' </summary>
    Public Overloads Function Equals(ByVal [other] As String) As Boolean _
      Implements IEquatable(Of String).Equals
      Return Equals(Me, [other])
    End Function

#Region "Metodi statici"

    Private Shared Function GetMACAddressWithSendARP(ByVal IPAddress As System.Net.IPAddress) As MACAddress
      ' The buffer is larger than a MAC. Only its first 6 bytes are kept.
      Dim buf(0 To 16 - 1) As Byte
      Dim mac(0 To 6 - 1) As Byte
      Dim len As Integer = buf.Length
      ' Any nonzero result gives Nothing rather than an exception. A source of 0 leaves the choice
      ' of source to the system.
      If SendARP(IPAddress.GetAPIInt, 0, buf, len) <> 0 Then
        Return Nothing
      Else
        Array.Copy(buf, 0, mac, 0, 6)
        Return New MACAddress(mac)
      End If
    End Function

    ''' <summary>
    ''' Crea e restituisce un Dictionary contenente
    ''' indirizzi IP (chiave) e corrispondenti indirizzi MAC (valore)
    ''' che fungerà da Cache per ridurre le chiamate
    ''' al sistema operativo
    ''' </summary>
    Private Shared Function GetARPListCache() As Dictionary(Of String, MACAddress)
      Dim C As New Dictionary(Of String, MACAddress)
      Dim pdwSize As Integer = 0

      ' Stima della dimensione del buffer necessario
      Dim nRet As Integer = MACAddress.GetIpNetTable(IntPtr.Zero, pdwSize, False)
      ' The sizing call with no buffer is expected to fail with ERROR_INSUFFICIENT_BUFFER after
      ' setting pdwSize. Any other code is thrown as Win32Exception.
      If nRet <> ERROR_INSUFFICIENT_BUFFER Then
        Throw New ComponentModel.Win32Exception(nRet)
      End If
      ' Set to Zero before the Try, so the Finally frees nothing if AllocCoTaskMem itself throws.
      Dim pIpNetTable As IntPtr = IntPtr.Zero

      Try
        pIpNetTable = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(pdwSize)
        ' The second call fills the buffer sized by the first. bOrder False leaves the rows
        ' unsorted.
        nRet = MACAddress.GetIpNetTable(pIpNetTable, pdwSize, False)
        If nRet <> 0 Then
          Throw New ComponentModel.Win32Exception(nRet)
        End If

        ' Table layout is a 4-byte row count followed by the rows back to back. Row t starts at
        ' byte 4 + 24 * t, so row t = 2 starts at byte 52.
        Dim NumEntries As Int32 = System.Runtime.InteropServices.Marshal.ReadInt32(pIpNetTable)
        Dim pStartRow As New IntPtr(pIpNetTable.ToInt64() + System.Runtime.InteropServices.Marshal.SizeOf(GetType(Int32)))

        Dim Rows(0 To NumEntries - 1) As MACAddress.MIB_IPNETROW
        For t = 0 To NumEntries - 1
          Rows(t) = CType(System.Runtime.InteropServices.Marshal.PtrToStructure( _
                       New IntPtr(pStartRow.ToInt64() + (t * System.Runtime.InteropServices.Marshal.SizeOf(GetType(MACAddress.MIB_IPNETROW)))), _
                       GetType(MACAddress.MIB_IPNETROW)), _
                       MACAddress.MIB_IPNETROW)
        Next

        For t = 0 To NumEntries - 1
          ' dwAddr is passed as read from the table, and the key is its dotted ToString.
          Dim Addr As New System.Net.IPAddress(Rows(t).dwAddr)
          With Rows(t)
            ' Rows with no address are skipped. When an IP appears twice the first row with an
            ' address wins. Only the first 6 of the 8 address bytes are kept.
            If .dwPhysAddrLen <> 0 AndAlso Not C.ContainsKey(Addr.ToString) Then
              C.Add(Addr.ToString, New MACAddress(New Byte() {.mac0, .mac1, .mac2, .mac3, .mac4, .mac5}))
            End If
          End With
        Next

        GetARPListCache = C
      Finally
        ' Runs on success and after every throw above.
        System.Runtime.InteropServices.Marshal.FreeCoTaskMem(pIpNetTable)
      End Try
    End Function

    Private Shared Function GetMACAddressFromCache(ByVal IPAddress As String, ByVal RefreshARPCacheSec As Integer) As MACAddress
      Dim MAC As MACAddress = Nothing
      ' Rinnova la cache se necessario
      If ARPCacheRefreshDate = Date.MinValue OrElse _
         RefreshARPCacheSec <= 0 OrElse _
         Now.Subtract(ARPCacheRefreshDate).TotalSeconds >= RefreshARPCacheSec Then
        ' Reloads when the table was never loaded, on every call when RefreshARPCacheSec <= 0, or
        ' once the table is at least that many seconds old. With 60, a lookup 59 s after loading
        ' still uses the old table. If loading throws, the old table and date stay, so the next
        ' call tries again.
        ARPCache = GetARPListCache()
        ARPCacheRefreshDate = Now
      End If
      ' A missing key leaves MAC as Nothing.
      ARPCache.TryGetValue(IPAddress, MAC)
      Return MAC
    End Function

    ''' <summary>Restituisce l'indirizzo MAC specificato</summary>
    ''' <param name="IPAddress">Indirizzo IP del nodo</param>
    ''' <returns>Indirizzo MAC oppure Nothing quando non è possibile recuperarlo</returns>
    Public Shared Function FromIPAddress(ByVal IPAddress As System.Net.IPAddress) As MACAddress
      ' By default the cache is tried first, with a 60-second refresh, and then a direct request.
      Return FromIPAddress(IPAddress, MACAddressGetStrategy.CacheOrRequest, 60)
    End Function

    ''' <summary>Restituisce l'indirizzo MAC specificato</summary>
    ''' <param name="IPAddress">Indirizzo IP del nodo</param>
    ''' <param name="Strategy">Strategia da adottare per il recupero dell'Indirizzo MAC</param>
    ''' <param name="RefreshARPCacheSec">Secondi dopo i quali la cache ARP viene rinnovata</param>
    ''' <returns>Indirizzo MAC oppure Nothing quando non è possibile recuperarlo</returns>
    Public Shared Function FromIPAddress(ByVal IPAddress As System.Net.IPAddress, _
                                         ByVal Strategy As MACAddressGetStrategy, _
                                         ByVal RefreshARPCacheSec As Integer) As MACAddress
      ' indirizzo di ritorno che conterrà l'Indirizzo MAC
      ' verrà lasciato a Nothing come valore per indicare
      ' che l'indirizzo non è conosciuto o non esiste.
      Dim MAC As MACAddress
      Select Case Strategy
        Case MACAddressGetStrategy.UseCache, MACAddressGetStrategy.CacheOrRequest ' usa cache e, se richiesto, sendarp
          ' Only Win32Exception from reading the table is caught, so the fallback can still run.
          ' Other exceptions propagate.
          Try
            MAC = GetMACAddressFromCache(IPAddress.ToString, RefreshARPCacheSec)
          Catch ex As ComponentModel.Win32Exception
            MAC = Nothing
          End Try
          ' UseCache never sends a request. CacheOrRequest falls back to SendARP only after a
          ' cache miss or a failed read.
          If MAC Is Nothing AndAlso Strategy = MACAddressGetStrategy.CacheOrRequest Then
            MAC = GetMACAddressWithSendARP(IPAddress)
          End If
        Case MACAddressGetStrategy.RequestToNode, MACAddressGetStrategy.RequestOrCache ' usa sendarp e, se richiesto, cache
          ' RequestToNode never reads the table. RequestOrCache reads it only when the request
          ' fails.
          MAC = GetMACAddressWithSendARP(IPAddress)
          If MAC Is Nothing AndAlso Strategy = MACAddressGetStrategy.RequestOrCache Then
            Try
              MAC = GetMACAddressFromCache(IPAddress.ToString, RefreshARPCacheSec)
            Catch ex As ComponentModel.Win32Exception
              MAC = Nothing
            End Try
          End If
        Case Else
          Throw New ArgumentOutOfRangeException("Strategy")
      End Select
      Return MAC
    End Function

#End Region

#End Region

  End Class

End Namespace
