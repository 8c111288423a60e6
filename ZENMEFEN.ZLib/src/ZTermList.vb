''' <summary>
''' List of terminals.
''' </summary>
Public Class ZTermList
    Inherits List(Of ZTerm)

    ''' <summary>
    ''' First terminal whose serial number is already known (never read from the device here) and
    ''' equals SerialNumber, ignoring case; Nothing if none.
    ''' </summary>
    Public Function GetBySerialNumber(ByVal SerialNumber As String) As ZTerm
        For Each Term As ZTerm In Me
            If Term.SerialNumberRequested AndAlso String.Equals(Term.SerialNumber, SerialNumber, StringComparison.OrdinalIgnoreCase) Then Return Term
        Next
        Return Nothing
    End Function
End Class
