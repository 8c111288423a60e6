''' <summary>
''' Holds punches keyed by their ID, so adding a second punch with the same ID throws
''' ArgumentException. FromDB loads through DB.GetTimbs for one user or for all users, and
''' FromDataTable takes UserID from the first row with a positive UserID. GetByDay selects by plain
''' calendar date, with no virtual-midnight shift, ordered by time. GetTimbIndexInDay gives the
''' zero-based position of a punch among that day's punches, or -1 when no punch has that exact
''' time. Example: with punches at 08:00, 12:00 and 13:00, the 12:00 punch gives 1.
''' </summary>
Public Class TimbInfoList
    Inherits ObjectModel.KeyedCollection(Of Integer, TimbInfo)

    Public UserID As Integer = 0


    Public Shared Function FromDB(UserID As Integer, StartDate As Date, EndDate As Date, Optional TermID As Integer = 0, Optional IncludeWorkcodeTimbs As Boolean = False) As TimbInfoList

        FromDB = DB.GetTimbs(UserID, StartDate, EndDate, TermID, IncludeWorkcodeTimbs)
        FromDB.UserID = UserID

    End Function

    Public Shared Function FromDB(StartDate As Date, EndDate As Date, Optional TermID As Integer = 0) As TimbInfoList

        FromDB = DB.GetTimbs(StartDate, EndDate, TermID)
        'FromDB.UserID non valorizzato...

    End Function

    Public Shared Function FromDataTable(DT As DataTable) As TimbInfoList
        Dim R As DataRow
        Dim x As TimbInfoList
        Dim Item As TimbInfo

        x = New TimbInfoList
        For Each R In DT.Rows
            Item = TimbInfo.FromDataRow(R)
            x.Add(Item)
            If x.UserID = 0 AndAlso Item.UserID > 0 Then
                x.UserID = Item.UserID
            End If
        Next

        Return x
    End Function

    'Selezione in base alla data di timbratura - escluse eventuali correzioni...
    Public Function GetByDay(Day As Date) As IEnumerable(Of TimbInfo)
        Dim L As New TimbInfoList

        Day = Day.Date
        For Each X As TimbInfo In Me
            If X.DateTime.Date = Day Then
                L.Add(X)
            End If
        Next

        Return L.OrderBy(Function(Item) Item.DateTime)
    End Function

    Public Function GetTimbIndexInDay(TimbDateTime As Date) As Integer
        Dim L As IEnumerable(Of TimbInfo)
        Dim Index As Integer = 0
        Dim D As TimbInfo

        L = GetByDay(TimbDateTime.Date)
        For Each D In L
            If D.DateTime = TimbDateTime Then
                Return Index
            End If
            Index += 1
        Next

        Return -1 'Non previsto: chiave non trovata...
    End Function

    Protected Overrides Function GetKeyForItem(item As TimbInfo) As Integer
        Return item.ID
    End Function

End Class
