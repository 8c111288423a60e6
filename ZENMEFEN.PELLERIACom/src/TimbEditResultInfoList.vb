''' <summary>
''' Merges raw clock punches with their edit records into one list of combined entries, for one user
''' or for all users, and derives worked time per day and per month from it. The LoadFromDB
''' overloads add an entry for each punch, then pass each edit to SetTimbEdit, which either attaches
''' it to the punch it corrects or adds it as a standalone entry. GetByDay, GetDaySummary, Arrotonda
''' and CalcMonthSummary shift every time back by Config.VirtualMidnightTime to pick its day. They
''' read the non-deleted entries of a day, in time order, as alternating entry and exit. Every
''' insert, replace, remove or clear raises Changed.
''' </summary>
Public Class TimbEditResultInfoList
    Inherits Collections.ObjectModel.Collection(Of TimbEditResultInfo)

    ''' <summary>
    ''' Set to the requested user by the per-user LoadFromDB and to 0 by the all-users overload.
    ''' </summary>
    Public UserID As Integer

    Public Shared Function LoadFromDB(UserID As Integer, StartDate As Date, EndDate As Date, Optional TermID As Integer = 0, Optional IncludeTimbsWithoutTerm As Boolean = False, Optional IncludeWorkcodeTimbs As Boolean = False) As TimbEditResultInfoList
        Dim L As New TimbEditResultInfoList
        Dim TL As TimbInfoList = TimbInfoList.FromDB(UserID, StartDate, EndDate, TermID, IncludeWorkcodeTimbs)
        Dim TEL As TimbEditInfoList = TimbEditInfoList.FromDB(UserID, StartDate, EndDate, TermID)

        For Each T As TimbInfo In TL
            L.Add(New TimbEditResultInfo(T))
        Next
        ' Edits are applied only after every punch is in the list, so that an edit whose
        ' OriginalID points at a punch can find that punch's entry.
        For Each TE As TimbEditInfo In TEL
            L.SetTimbEdit(TE, IncludeTimbsWithoutTerm)
        Next

        L.UserID = UserID
        Return L
    End Function
    Public Shared Function LoadFromDB(StartDate As Date, EndDate As Date, Optional TermID As Integer = 0, Optional IncludeTimbsWithoutTerm As Boolean = False) As TimbEditResultInfoList
        Dim L As New TimbEditResultInfoList
        Dim TL As TimbInfoList = TimbInfoList.FromDB(StartDate, EndDate, TermID)
        Dim TEL As TimbEditInfoList = TimbEditInfoList.FromDB(StartDate, EndDate, TermID)

        For Each T As TimbInfo In TL
            L.Add(New TimbEditResultInfo(T))
        Next
        For Each TE As TimbEditInfo In TEL
            L.SetTimbEdit(TE, IncludeTimbsWithoutTerm)
        Next

        L.UserID = 0
        Return L
    End Function

    ''' <summary>
    ''' An edit with OriginalID &gt; 0 is attached to that punch's entry, or dropped with Nothing
    ''' returned if the punch was not loaded. A second edit for the same punch throws. An edit with
    ''' no original becomes a new entry only if it has a terminal or IncludeTimbsWithoutTerm is set;
    ''' otherwise Nothing is returned.
    ''' </summary>
    Private Function SetTimbEdit(TimbEdit As TimbEditInfo, IncludeTimbsWithoutTerm As Boolean) As TimbEditResultInfo
        Dim X As TimbEditResultInfo = Nothing

        If TimbEdit.OriginalID > 0 Then
            X = GetByOrigTimbID(TimbEdit.OriginalID)
            If Not X Is Nothing Then
                If Not X.EditTimb Is Nothing Then
                    Throw New ApplicationException("Più di un record di TimbEdits relativi alla stessa timbratura originale")
                End If
                X.EditTimb = TimbEdit
            End If
        ElseIf TimbEdit.TermID > 0 OrElse IncludeTimbsWithoutTerm Then
            X = New TimbEditResultInfo(TimbEdit)
            Try
                Add(X)
            Catch ex As ArgumentException
                'Si verifica un errore qualora vi sia più di registrazione di TimbEdits con la stessa data (non specificata come timbratura originale)...
                Dim Cur As TimbEditResultInfo = GetByDateUserID(TimbEdit.DateTime, TimbEdit.UserID)
                ' If no entry has the same time and user, the edit is discarded, yet X, which was
                ' never added, is still returned.
                If Cur IsNot Nothing Then
                    Cur.EditTimb = TimbEdit
                End If
            End Try

        End If
        Return X
    End Function

    ''' <summary>
    ''' This and the two lookups below scan linearly, return the first match in list order and
    ''' return Nothing when none matches.
    ''' </summary>
    Public Function GetByOrigTimbID(OrigTimbID As Integer) As TimbEditResultInfo
        For Each X As TimbEditResultInfo In Me
            If X.OrigTimbID = OrigTimbID Then
                Return X
            End If
        Next
        Return Nothing
    End Function

    Public Function GetByEditTimbID(EditTimbID As Integer) As TimbEditResultInfo
        For Each X As TimbEditResultInfo In Me
            If X.EditTimbID = EditTimbID Then
                Return X
            End If
        Next
        Return Nothing
    End Function

    Public Function GetByDateUserID(TimbDateTime As Date, UserID As Integer) As TimbEditResultInfo
        For Each X As TimbEditResultInfo In Me
            If X.DateTime = TimbDateTime AndAlso X.UserID = UserID Then
                Return X
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Example: if Config.VirtualMidnightTime were 4 hours, a punch at 02:30 on the 6th becomes
    ''' 22:30 on the 5th and so belongs to day 5.
    ''' </summary>
    Public Function GetByDay(Day As Date) As IEnumerable(Of TimbEditResultInfo)
        Dim L As New TimbEditResultInfoList
        Dim D As Date

        Day = Day.Date
        For Each X As TimbEditResultInfo In Me
            D = X.DateTime
            D = D.Subtract(Config.VirtualMidnightTime)
            If D.Date = Day Then
                Try
                    L.Add(X)
                Catch ex As ArgumentException
                    'Errore possibile quando vi è più di una timbratura registrata nello stesso orario dallo stesso utente...
                End Try
            End If
        Next

        ' GetDaySummary pairs entries by position, so this time ordering is what makes the
        ' entry/exit alternation correct.
        Return L.OrderBy(Function(Item) Item.DateTime) 'N.B.: IMPORTANTE...
    End Function

    ''' <summary>
    ''' The terminal comes from the original punch's DeviceID whenever there is one. The edit's
    ''' TermID is used only for entries with no original punch.
    ''' </summary>
    Public Function GetByTermID(TermID As Integer) As TimbEditResultInfoList
        Dim L As New TimbEditResultInfoList

        For Each X As TimbEditResultInfo In Me
            If (Not X.OrigTimb Is Nothing AndAlso X.OrigTimb.DeviceID = TermID) OrElse
                (X.OrigTimb Is Nothing AndAlso Not X.EditTimb Is Nothing AndAlso X.EditTimb.TermID = TermID) Then
                L.Add(X)
            End If
        Next

        Return L
    End Function

    ''' <summary>
    ''' Example: non-deleted results at 08:00, 12:00, 13:00 and 17:30 give
    ''' (12:00−08:00)+(17:30−13:00) = 8h30. An unpaired last entry adds nothing.
    ''' </summary>
    Public Function GetDaySummary(Day As Date) As DaySummaryInfo
        Dim List As IEnumerable(Of TimbEditResultInfo) = GetByDay(Day)
        Dim Summary As New DaySummaryInfo
        Dim StartEntering As Date
        Dim WorkTS As TimeSpan = TimeSpan.Zero
        Dim IsStartDate As Boolean = True

        For I As Integer = 0 To List.Count - 1
            If Not List(I).IsDeleted Then
                If IsStartDate Then
                    StartEntering = List(I).ResultDateTime(False)
                Else
                    WorkTS = WorkTS.Add(List(I).ResultDateTime(False).Subtract(StartEntering))
                End If
                IsStartDate = Not IsStartDate 'Si alternano entrata e uscita!
            End If
        Next

        Summary.UserWorkedTime = WorkTS
        Return Summary
    End Function


    ''' <summary>
    ''' Raised after the base operation completes in each of the four overrides below.
    ''' </summary>
    Public Event Changed(sender As Object, e As EventArgs)

    Protected Overrides Sub ClearItems()
        MyBase.ClearItems()
        RaiseEvent Changed(Me, New EventArgs)
    End Sub

    Protected Overrides Sub InsertItem(index As Integer, item As TimbEditResultInfo)
        MyBase.InsertItem(index, item)
        RaiseEvent Changed(Me, New EventArgs)
    End Sub

    Protected Overrides Sub RemoveItem(index As Integer)
        MyBase.RemoveItem(index)
        RaiseEvent Changed(Me, New EventArgs)
    End Sub

    Protected Overrides Sub SetItem(index As Integer, item As TimbEditResultInfo)
        MyBase.SetItem(index, item)
        RaiseEvent Changed(Me, New EventArgs)
    End Sub


    ''' <summary>
    ''' Walks non-deleted entries in time order and sets ArrotDateTime. The time used is the
    ''' original punch truncated to the minute, or else DateTime. The first entry of a virtual day,
    ''' or one more than 16 hours after the previous entry, counts as an entry and is rounded up to
    ''' a multiple of Minuti. The entries after it alternate exit and entry, and exits are rounded
    ''' down. Example with Minuti = 15: 07:52 gives ceil(52/15)*15 = 60, so AddMinutes carries to
    ''' 08:00, and an exit at 17:08 gives floor(8/15)*15 = 0, which is 17:00.
    ''' </summary>
    Public Sub Arrotonda(Minuti As Integer)
        Dim DLast As Date
        Dim DPrec As Date
        Dim InSend As Boolean = True
        Dim X As Date
        Dim D As Date = Nothing
        Dim XMin As Integer
        Dim Day As Date = Nothing
        Dim NewDay As Date

        If Count = 0 Then Exit Sub
        Day = Item(0).DateTime
        ' The previous virtual day starts as the last day of the month before Item(0)'s month.
        NewDay = New Date(Day.Year, Day.Month, 1)
        DPrec = NewDay.AddDays(-1)
        For Each T As TimbEditResultInfo In OrderBy(Function(Elem) Elem.DateTime)
            If Not T.IsDeleted Then
                If Not T.OrigTimb Is Nothing Then
                    X = New Date(T.OrigTimb.DateTime.Year, T.OrigTimb.DateTime.Month, T.OrigTimb.DateTime.Day, T.OrigTimb.DateTime.Hour, T.OrigTimb.DateTime.Minute, 0)
                Else
                    X = T.DateTime
                End If

                DLast = D
                D = X.Subtract(Config.VirtualMidnightTime)
                XMin = X.Minute
                ' D starts as Date.MinValue, so for the first entry the gap is huge and the
                ' sequence restarts as an entry.
                If D.Date <> DPrec.Date OrElse D.Subtract(DLast).TotalHours > 16 Then
                    DPrec = D.Date
                    InSend = True
                Else
                    InSend = Not InSend
                End If
                ' With Minuti of 0 or 1 the minute is kept, and only the seconds are dropped.
                If Minuti > 1 Then
                    If InSend Then
                        XMin = CInt(Math.Ceiling(XMin / Minuti) * Minuti)
                    Else
                        XMin = CInt(Math.Floor(XMin / Minuti) * Minuti)
                    End If
                End If
                NewDay = New Date(X.Year, X.Month, X.Day, X.Hour, 0, 0)
                X = NewDay.AddMinutes(XMin)
                T.ArrotDateTime = X
            End If
        Next

    End Sub

    ''' <summary>
    ''' Saturdays and Sundays count as Holidays and every other day as a WorkingDay. Worked time is
    ''' summed by pairing entries as in GetDaySummary. Each day with at least one counted entry adds
    ''' to UserWorkedDays.
    ''' </summary>
    Public Function CalcMonthSummary(Year As Integer, Month As Integer) As MonthSummaryInfo
        Dim S As New MonthSummaryInfo
        Dim Worked() As Boolean
        Dim DLast As Date = Nothing
        Dim D As Date = Nothing
        Dim Start As Date = Nothing
        Dim DateIsStart As Boolean = Nothing
        Dim Day As Date
        Dim DayList As Integer
        Dim y As Date = New Date(Year, Month, 1)

        ' Starting on the day before the 1st ensures the first in-month entry always differs from
        ' DLast and so begins as an entry.
        DLast = y.AddDays(-1)
        DayList = Date.DaysInMonth(Year, Month)
        ' ReDim gives indexes 0 to DayList, so D.Day indexes directly and slot 0 stays unused.
        ReDim Worked(DayList)
        S.MonthDays = DayList

        For I As Integer = 1 To DayList
            Day = New Date(Year, Month, I)
            If Day.DayOfWeek = DayOfWeek.Saturday OrElse Day.DayOfWeek = DayOfWeek.Sunday Then
                S.Holidays += 1
            Else
                S.WorkingDays += 1
            End If
        Next

        ' Every non-deleted item whose virtual day falls in Year and Month is counted; one of
        ' another month's virtual day belongs to that month's summary. Pairing restarts at each
        ' virtual day.
        For Each T As TimbEditResultInfo In OrderBy(Function(Item) Item.DateTime)
            If Not T.IsDeleted Then
                y = T.DateTime
                D = y.Subtract(Config.VirtualMidnightTime)
                If D.Year <> Year OrElse D.Month <> Month Then Continue For
                Worked(D.Day) = True
                If D.Date <> DLast Then
                    DLast = D.Date
                    DateIsStart = True
                Else
                    DateIsStart = Not DateIsStart
                End If

                If DateIsStart Then
                    Start = T.ResultDateTime(False)
                Else
                    S.UserWorkedTime += T.ResultDateTime(False) - Start
                End If
            End If
        Next

        For I As Integer = 1 To DayList
            If Worked(I) Then S.UserWorkedDays += 1
        Next

        Return S
    End Function

    ''' <summary>
    ''' Compares by reference, so an item can be checked against the others for a time clash without
    ''' matching itself.
    ''' </summary>
    Public Overloads Function Contains(Key As Date, ExcludeItem As TimbEditResultInfo) As Boolean
        For Each Val As TimbEditResultInfo In Me
            If Not Val Is ExcludeItem AndAlso Val.DateTime = Key Then
                Return True
            End If
        Next
        Return False
    End Function

End Class
