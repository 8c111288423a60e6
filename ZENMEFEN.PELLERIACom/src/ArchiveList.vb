''' <summary>
''' A collection of ArchiveInfo keyed by their first-of-month dates. AddDR adds a row's TimbsCount
''' to the archive already stored for that month. Rows for months not in the collection change
''' nothing.
''' </summary>
Public Class ArchiveList
    Inherits ObjectModel.KeyedCollection(Of Date, ArchiveInfo)

    Protected Overrides Function GetKeyForItem(item As ArchiveInfo) As Date
        Return item.Month
    End Function

    Public Sub AddDR(DR As DataRow)
        Dim cKey As New Date(CInt(CStr(DR("Month")).Substring(0, 4)), CInt(CStr(DR("Month")).Substring(5, 2)), 1)
        If Contains(cKey) Then
            With Me(cKey)
                .TimbCount += DR("TimbsCount")
            End With
        End If
    End Sub

End Class
