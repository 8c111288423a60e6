' Defines collection and record types for user groups and per-user punch lists. UsersGroupsList
' keys groups by ID and helps choose and check group codes. UsersGroupInfo holds a group and the
' terminals tied to it, as a ZTerm list plus an all-terminals flag that its TermIDs text reads and
' writes. UsersTimbInfoList keys punch lists by user ID.
Imports System.Collections.ObjectModel
Imports ZENMEFEN.Data
Imports ZENMEFEN.ZLib

''' <summary>
''' Lookup by group ID; adding a second group with the same ID throws ArgumentException.
''' </summary>
Public Class UsersGroupsList
    Inherits KeyedCollection(Of Integer, UsersGroupInfo)

    Protected Overrides Function GetKeyForItem(ByVal item As UsersGroupInfo) As Integer
        Return item.ID
    End Function

    ''' <summary>
    ''' Only three-digit numeric codes count. For example, codes 001, 007 and AB give 008, an empty
    ''' list gives 001, and after 999 the result is 1000.
    ''' </summary>
    Public Function GetNewCode() As String
        Dim CurMaxCode As Integer = 0
        For Each UG As UsersGroupInfo In Me
            If UG.Code.Length = 3 AndAlso IsNumeric(UG.Code) AndAlso CInt(UG.Code) > CurMaxCode Then CurMaxCode = CInt(UG.Code)
        Next
        GetNewCode = (CurMaxCode + 1).ToString("000")
    End Function

    ''' <summary>
    ''' ExcludeItem is compared by reference, so a group being edited does not clash with its own
    ''' code.
    ''' </summary>
    Public Function IsCodeUnique(ByVal Code As String, Optional ByVal ExcludeItem As UsersGroupInfo = Nothing) As Boolean
        For Each UG As UsersGroupInfo In Me
            If UG IsNot ExcludeItem AndAlso UG.Code = Code Then Return False
        Next
        Return True
    End Function

End Class

Public Class UsersGroupInfo
    Private pID As Integer
    Private pCode As String
    Private pName As String
    ''' <summary>
    ''' Filled only through TermIDs, and empty whenever pAllTerms is True.
    ''' </summary>
    Private pTerms As New ZTermList
    Private pAllTerms As Boolean

    Public Sub New(ByVal ID As Integer, ByVal Code As String, ByVal Name As String, ByVal TermIDs As String)
        pID = ID
        pCode = Code
        pName = Name
        ' Goes through the TermIDs setter, so the text is parsed into terminals.
        Me.TermIDs = TermIDs
    End Sub

    Public Sub New(ByVal DR As DataRow)
        ' A missing ID, Code, Name or TermIDs falls back to 0 or an empty string.
        Me.New(DR.GetValue(Of Integer)("ID", 0), _
               DR.GetValue(Of String)("Code", ""), _
               DR.GetValue(Of String)("Name", ""), _
               DR.GetValue(Of String)("TermIDs", ""))
    End Sub

    Public ReadOnly Property ID() As Integer
        Get
            Return pID
        End Get
    End Property
    ''' <summary>
    ''' KeyedCollection does not re-key an item it already holds, so set the ID before adding the
    ''' group to a UsersGroupsList.
    ''' </summary>
    Friend Sub SetID(ByVal ID As Integer)
        pID = ID
    End Sub
    Public Property Code() As String
        Get
            Return pCode
        End Get
        Set(ByVal value As String)
            pCode = value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return pName
        End Get
        Set(ByVal value As String)
            pName = value
        End Set
    End Property
    Public ReadOnly Property Terms() As ZTermList
        Get
            Return pTerms
        End Get
    End Property
    Public Property AllTerms() As Boolean
        Get
            Return pAllTerms
        End Get
        Set(value As Boolean)
            ' Turning the flag on empties the terminal list; turning it off leaves the list empty
            ' until terminals are added.
            If pAllTerms <> value Then
                If value Then pTerms.Clear()
            End If
            pAllTerms = value
        End Set
    End Property

    ''' <summary>
    ''' Text form for storage: ALL, or terminal IDs joined by commas such as 3,7. An empty list
    ''' gives an empty string.
    ''' </summary>
    Public Property TermIDs() As String
        Get
            Dim sb As New Text.StringBuilder

            If pAllTerms Then
                Return "ALL"
            Else
                For Each t As ZTerm In pTerms
                    If sb.Length > 0 Then sb.Append(",")
                    sb.Append(t.Info.ID)
                Next
                Return sb.ToString
            End If
        End Get
        Set(ByVal value As String)
            Dim Parts() As String
            Dim Item As ZTerm
            Dim x As Integer
            Dim y As Integer

            If value Is Nothing Then value = ""

            ' Any text that starts with ALL, in any case, selects all terminals. Otherwise, for
            ' example, 3,x,9 keeps terminals 3 and 9 if Terms.Devices knows them, dropping
            ' non-numbers and unknown IDs.
            If value.StartsWith("ALL", StringComparison.CurrentCultureIgnoreCase) Then
                pAllTerms = True
                pTerms.Clear()
            Else
                pAllTerms = False
                pTerms.Clear()
                Parts = value.Split(","c)
                For x = 0 To Parts.Length - 1
                    If Integer.TryParse(Parts(x), y) Then
                        Item = Global.ZENMEFEN.PELLERIACom.Terms.Devices.GetByDBID(y, Nothing)
                        If Item IsNot Nothing Then pTerms.Add(Item)
                    End If
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' Display text: TUTTI for all, NESSUNO for none, otherwise names joined by commas. Each name
    ''' is the requested name when set and non-empty, else the standard name.
    ''' </summary>
    Public ReadOnly Property TermsDescription() As String
        Get
            Dim sb As Text.StringBuilder
            If Me.AllTerms Then
                Return "TUTTI"
            ElseIf pTerms.Count > 0 Then
                sb = New Text.StringBuilder
                For Each Term As ZTerm In Me.Terms
                    If sb.Length > 0 Then sb.Append(", ")
                    sb.Append(If(Term.NameRequested AndAlso If(Term.Name, "") <> "", Term.Name, Term.StandardName))
                Next
                Return sb.ToString
            Else
                Return "NESSUNO"
            End If
        End Get
    End Property
End Class

''' <summary>
''' One punch list per user, keyed by UserID; adding a second list for the same user throws
''' ArgumentException.
''' </summary>
Public Class UsersTimbInfoList
    Inherits KeyedCollection(Of Integer, TimbInfoList)

    Protected Overrides Function GetKeyForItem(ByVal item As TimbInfoList) As Integer
        Return item.UserID
    End Function
End Class
