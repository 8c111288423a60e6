' Stand-in for the ArpLookup package (not available here): only the members 006 calls. It reads the
' kernel's ARP table (/proc/net/arp, or the file ARPLOOKUP_TABLE names) and sends nothing on the network; where that file is missing
' (e.g. Windows) IsSupported is False.
Imports System.Net
Imports System.Net.NetworkInformation

Public NotInheritable Class Arp

    ''' <summary>The kernel's table, or a file of its format named by ARPLOOKUP_TABLE (loopback has no ARP entries)</summary>
    Private Shared ReadOnly Property ArpTable As String
        Get
            Return If(Environment.GetEnvironmentVariable("ARPLOOKUP_TABLE"), "/proc/net/arp")
        End Get
    End Property

    Public Shared ReadOnly Property IsSupported As Boolean
        Get
            Return IO.File.Exists(ArpTable)
        End Get
    End Property

    ''' <summary>MAC address of a complete entry for <paramref name="ip"/>, or Nothing if there is none.</summary>
    Public Shared Function Lookup(ip As IPAddress) As PhysicalAddress
        ' Columns: IP address, HW type, Flags (0x2 = complete), HW address, Mask, Device.
        For Each Line In IO.File.ReadAllLines(ArpTable).Skip(1)
            Dim F = Line.Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If F.Length >= 4 AndAlso F(0) = ip.ToString() AndAlso (Convert.ToInt32(F(2), 16) And 2) <> 0 Then
                Return New PhysicalAddress(F(3).Split(":"c).Select(Function(H) Convert.ToByte(H, 16)).ToArray())
            End If
        Next
        Return Nothing
    End Function

    Public Shared Function TryLookup(ip As IPAddress, ByRef mac As PhysicalAddress) As Boolean
        mac = If(IsSupported, Lookup(ip), Nothing)
        Return mac IsNot Nothing
    End Function

End Class
