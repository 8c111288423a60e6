Imports ZENMEFEN.Networking

Namespace Networking

  ''' <summary>Range di indirizzi IP</summary>
  <Serializable()> Public Class IPAddressRange

#Region "Campi"

    ''' <summary>
    ''' Set only after the walk returns the address whose value is UInt32.MaxValue. pAddr cannot be
    ''' incremented past it, so this flag, not pAddr &gt; ToAddr, ends such a range.
    ''' </summary>
    Private End_ As Boolean = False
    ''' <summary>
    ''' Cursor holding the next address NextAddresses will return. Once a range is used up it sits
    ''' at ToAddr + 1.
    ''' </summary>
    Private pAddr As UInt32
    Private FromAddr As UInt32 = 0
    Private ToAddr As UInt32 = 0

#End Region

#Region "Costruttori"

    ''' <summary>Inizializza un nuovo range di indirizzi IP</summary>
    Public Sub New()
      pAddr = 0
    End Sub

    ''' <summary>Inizializza un nuovo range di indirizzi IP</summary>
    ''' <param name="FromAddress">Indirizzo iniziale</param>
    ''' <param name="ToAddress">Indirizzo finale</param>
    Public Sub New(ByVal FromAddress As System.Net.IPAddress, ByVal ToAddress As System.Net.IPAddress)
      FromAddr = FromAddress.ToInteger
      ToAddr = ToAddress.ToInteger
      If ToAddr < FromAddr Then Throw New ArgumentException("Indirizzo di partenza più alto dell'indirizzo di arrivo!")
      pAddr = FromAddr
    End Sub

    ''' <summary>Inizializza un nuovo range di indirizzi IP</summary>
    ''' <param name="Str">
    ''' Stringa nel formato:
    ''' <para>XX.XX.XX.XX-YY.YY.YY.YY</para>
    ''' oppure
    ''' <para>XX.XX.XX.XX/CIDR</para>
    ''' oppure
    ''' <para>XX.XX.XX.XX</para>
    ''' </param>
    Public Sub New(ByVal Str As String)
      Dim Values As String() = Str.Split("-"c)
      Select Case Values.Length
        Case 1
          ' The slash form is handed to Subnet, so the range covers the whole subnet containing
          ' the address, not only the addresses from it upward.
          If Values(0).Contains("/") Then
            Dim Sub_ As New Subnet(Values(0).Trim)
            With Sub_.Range
              FromAddr = .FromAddr
              ToAddr = .ToAddr
            End With
          Else
            FromAddr = System.Net.IPAddress.Parse(Values(0).Trim).ToInteger
            ToAddr = System.Net.IPAddress.Parse(Values(0).Trim).ToInteger
          End If
        Case 2
          FromAddr = System.Net.IPAddress.Parse(Values(0).Trim).ToInteger
          ToAddr = System.Net.IPAddress.Parse(Values(1).Trim).ToInteger
        Case Else
          Throw New ArgumentException("IPAddressRange non valido: """ & Str & """")
      End Select
      If ToAddr < FromAddr Then Throw New ArgumentException("Indirizzo di partenza più alto dell'indirizzo di arrivo!")
      pAddr = FromAddr
    End Sub

    ''' <summary>
    ''' Esegue il parsing di una stringa contenente un singolo range di indirizzi IP
    ''' </summary>
    ''' <param name="Str">
    ''' Stringa nel formato:
    ''' <para>XX.XX.XX.XX-YY.YY.YY.YY</para>
    ''' oppure
    ''' <para>XX.XX.XX.XX/CIDR</para>
    ''' oppure
    ''' <para>XX.XX.XX.XX</para>
    ''' </param>
    ''' <returns>Range di indirizzi</returns>
    Public Shared Function Parse(ByVal Str As String) As IPAddressRange
      Return New IPAddressRange(Str)
    End Function

    ''' <summary>
    ''' Esegue il parsing di una stringa contenente più range di indirizzi IP
    ''' </summary>
    ''' <param name="Str">Stringa</param>
    ''' <returns>Array di indirizzi</returns>
    ''' <remarks>
    ''' OGNI RANGE deve essere definito su una singola riga chiusa da \r;
    ''' le righe vuote vengono ignorate.
    ''' </remarks>
    Public Shared Function ParseMultipleRanges(ByVal Str As String) As IPAddressRange()
      Dim R As New List(Of IPAddressRange)
      ' Only CR splits lines. The LF of a CRLF pair stays at the start of the next piece and the
      ' constructor's Trim removes it, so text from MultipleToString parses back. Blank lines are
      ' skipped, and any bad line throws, so no array is returned.
      For Each s In Str.Split(CChar(vbCr))
        If s.Trim <> "" Then R.Add(New IPAddressRange(s))
      Next
      Return R.ToArray
    End Function
    ''' <summary>
    ''' Eseguie la conversione di un array di range in una stringa
    ''' </summary>
    ''' <param name="Ranges">Array da cui creare la stringa</param>
    ''' <returns>Stringa generata</returns>
    Public Shared Function MultipleToString(ByVal Ranges As IPAddressRange()) As String
      With New Text.StringBuilder
        For Each r In Ranges
          ' The separator goes only between ranges, so an empty array gives an empty string.
          If .Length > 0 Then .Append(vbCrLf)
          .Append(r.ToString)
        Next
        Return .ToString
      End With
    End Function

    ''' <summary>
    ''' Resetta lo stato di End_of_List, consentendo di restituire nuovamente la
    ''' lista completa di indirizzi
    ''' </summary>
    Public Sub Restart()
      End_ = False
      pAddr = FromAddr
    End Sub

#End Region

#Region "Proprietà"

    ''' <summary>Indirizzo iniziale</summary>
    Public Property FromIPAddress() As System.Net.IPAddress
      Get
        Return FromAddr.FromInteger
      End Get
      Set(ByVal Value As System.Net.IPAddress)
        Dim v As UInt32 = Value.ToInteger
        If v > ToAddr Then Throw New ArgumentOutOfRangeException("FromIPAddress", "Indirizzo di partenza specificato superiore all'indirizzo di arrivo ToIPAddress")
        ' Keeps the cursor inside the range when the start moves up. Moving the start down leaves
        ' the cursor where it is.
        If pAddr < v Then pAddr = v
        FromAddr = v
      End Set
    End Property

    ''' <summary>Indirizzo finale</summary>
    Public Property ToIPAddress() As System.Net.IPAddress
      Get
        Return ToAddr.FromInteger
      End Get
      Set(ByVal Value As System.Net.IPAddress)
        Dim v As UInt32 = Value.ToInteger
        If v < FromAddr Then Throw New ArgumentOutOfRangeException("ToIPAddress", "Indirizzo di arrivo specificato superiore all'indirizzo di partenza FromIPAddress")
        ' Pulls the cursor back to just past the end when the end moves below it. Raising the end after a walk has
        ' finished lets NextAddress go on from the old end + 1, unless End_ is set.
        If pAddr > v Then pAddr = v + 1UI
        ToAddr = v
      End Set
    End Property

    ''' <summary>Indirizzo attualmente restituito dall'ultima chiamata a NextAddress</summary>
    Public Property CurrentIPAddress() As System.Net.IPAddress
      Get
        ' Returns the cursor, which is the next address to be returned, not the one the last
        ' NextAddress call gave.
        Return pAddr.FromInteger
      End Get
      Set(ByVal Value As System.Net.IPAddress)
        Dim v As UInt32 = Value.ToInteger
        If v < FromAddr OrElse v > ToAddr Then
          Throw New ArgumentOutOfRangeException("CurrentIPAddress", "Indirizzo IP specificato non compreso tra FromIPAddress e ToIPAddress")
        End If
        pAddr = v
      End Set
    End Property

#End Region

#Region "Metodi"

    ''' <summary>
    ''' Restituisce l'indirizzo successivo della lista indicata
    ''' </summary>
    ''' <returns>Indirizzo IP oppure Nothing quando non ci sono più indirizzi</returns>
    ''' <remarks>È possibile resettare lo stato di End_of_List usando Restart</remarks>
    Public Function NextAddress() As System.Net.IPAddress
      ' NextAddresses gives an empty array, never Nothing, at the end. This maps that to Nothing.
      Dim lst As System.Net.IPAddress() = NextAddresses(1)
      If lst IsNot Nothing AndAlso lst.Length > 0 Then
        Return lst(0)
      Else
        Return Nothing
      End If
    End Function

    ''' <summary>
    ''' Restituisce gli indirizzi successivi della lista indicata
    ''' </summary>
    ''' <param name="MaxCount">Numero massimo di indirizzi da restituire</param>
    ''' <returns>Indirizzi IP, al massimo MaxCount</returns>
    ''' <remarks>
    ''' È possibile resettare lo stato di End_of_List usando Restart
    ''' </remarks>
    Public Function NextAddresses(ByVal MaxCount As Integer) As System.Net.IPAddress()
      Dim AddrList As New List(Of System.Net.IPAddress)
      If Not End_ Then
        ' A MaxCount of 0 or less returns an empty array and leaves the cursor where it is.
        For t = 1 To MaxCount
          If pAddr > ToAddr Then Exit For
          AddrList.Add(pAddr.FromInteger)
          ' Incrementing UInt32.MaxValue would overflow, so the highest possible address ends the
          ' walk here.
          If pAddr = UInt32.MaxValue Then
            End_ = True
            Exit For
          End If
          pAddr += 1UI
        Next
      End If
      Return AddrList.ToArray
    End Function

    ''' <summary>Restituisce tutti gli indirizzi nel range</summary>
    Public Function GetRangeList() As System.Net.IPAddress()
      Dim i As Integer = 0
      ' Builds the list from FromAddr and does not touch the NextAddress cursor.
      Dim list(0 To AddressCount - 1) As System.Net.IPAddress
      For i = 0 To list.Length - 1
        list(i) = (FromAddr + CUInt(i)).FromInteger
      Next
      Return list
    End Function

#End Region

#Region "Proprietà calcolate"

    ''' <summary>Numero totale di indirizzi</summary>
    Public ReadOnly Property AddressCount() As Integer
      Get
        Return CInt(ToAddr - FromAddr + 1)
      End Get
    End Property

    ''' <summary>Stringa rappresentativa della lista di indirizzi</summary>
    Public Overrides Function ToString() As String
      ' A single-address range prints as the bare address, and the one-part constructor form reads
      ' that back.
      If FromAddr <> ToAddr Then
        Return String.Format("{0} - {1}", FromIPAddress.ToString, ToIPAddress.ToString)
      Else
        Return FromIPAddress.ToString
      End If
    End Function

#End Region

  End Class

End Namespace
