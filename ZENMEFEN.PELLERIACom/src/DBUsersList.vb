''' <summary>
''' Keyed collection of users by ID, with linear lookups by code, by RFID and by name and surname.
''' Each lookup can skip one user, compared by reference, so a caller can test for a duplicate while
''' ignoring a given user. GetForTerm and GetActiveUsers build new lists that share the same user
''' objects.
''' </summary>
Public Class DBUsersList
  Inherits ObjectModel.KeyedCollection(Of Integer, DBUserInfo)

  Public Groups As UsersGroupsList

  Protected Overrides Function GetKeyForItem(ByVal item As DBUserInfo) As Integer
    Return item.ID
  End Function

  Public Function GetByCode(ByVal Code As String, Optional ByVal ExcludeUser As DBUserInfo = Nothing) As DBUserInfo
    For Each U In Me
      ' The first match in collection order is returned, or Nothing if no user matches.
      If U.Code = Code AndAlso U IsNot ExcludeUser Then Return U
    Next
    Return Nothing
  End Function

  Public Function ContainsCode(ByVal Code As String, Optional ByVal ExcludeUser As DBUserInfo = Nothing) As Boolean
    Return GetByCode(Code, ExcludeUser) IsNot Nothing
  End Function

  Public Function GetByRFID(ByVal RFID As ULong, Optional ByVal ExcludeUser As DBUserInfo = Nothing) As DBUserInfo
    For Each U In Me
      If U.RFID = RFID AndAlso U IsNot ExcludeUser Then Return U
    Next
    Return Nothing
  End Function

  Public Function GetForTerm(ByVal TermID As Integer) As DBUsersList
    Dim ris As New DBUsersList
    For Each X In Me
      If X.Active Then
        ' An active user is sent to a terminal when it has no group, when its group covers all
        ' terminals, or when the group's terminal list contains TermID.
        If X.Group Is Nothing OrElse X.Group.AllTerms OrElse X.Group.Terms.ContainsID(TermID, Nothing) Then ris.Add(X)
      End If
    Next
    Return ris
  End Function

  Public Function GetActiveUsers() As DBUsersList
    Dim ris As New DBUsersList
    For Each X In Me
      If X.Active Then ris.Add(X)
    Next
    Return ris
  End Function

  Public Function ContainsRFID(ByVal RFID As ULong, Optional ByVal ExcludeUser As DBUserInfo = Nothing) As Boolean
    Return GetByRFID(RFID, ExcludeUser) IsNot Nothing
  End Function

  Public Function GetNewCode() As String
    Dim Code As Integer = 1
    Dim C As Integer
    For Each X In Me
      ' The result is one more than the largest numeric code, and non-numeric codes are ignored.
      ' Codes "3", "7" and "A12" give "8", and an empty list gives "1".
      If Integer.TryParse(X.Code, C) AndAlso C >= Code Then Code = C + 1
    Next
    Return Code.ToString
  End Function

  Public Function GetByNameSurname(ByVal Name As String, ByVal Surname As String, Optional ByVal ExcludeUser As DBUserInfo = Nothing) As DBUserInfo
    For Each X In Me
      ' Both name and surname are compared case-insensitively.
      If String.Compare(X.Name, Name, True) = 0 AndAlso String.Compare(X.Surname, Surname, True) = 0 AndAlso X IsNot ExcludeUser Then Return X
    Next
    Return Nothing
  End Function

  Public Function ContainsNameSurname(ByVal Name As String, ByVal Surname As String, Optional ByVal ExcludeUser As DBUserInfo = Nothing) As Boolean
    Return GetByNameSurname(Name, Surname, ExcludeUser) IsNot Nothing
  End Function

End Class
