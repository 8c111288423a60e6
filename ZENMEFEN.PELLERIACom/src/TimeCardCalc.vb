' Builds monthly attendance cards for a Reporting Services LocalReport from clock punches read
' through DataMaster. InitLocalReport must run first. It picks the report layout, sets the
' branding parameters and creates the CartellinoDataSet that Calc then clears and fills with one
' Cartellini row per card and one Days row per calendar day. When the report renders a subreport,
' Cartellino_SubreportProcessing gives it the Days rows that match the card's UserID, Month and
' TermID, then raises CartellinoSubreportProcessing, on SynchronizingForm's thread when a form is
' given. SelectionInfo carries which users and month to print, plus the display options.
Imports ZENMEFEN
Imports ZENMEFEN.Data
Imports ZENMEFEN.ZLib
Imports System.Data
Imports SHA = ZENMEFEN.SysHelpersAPI

Imports Microsoft.Reporting.WinForms

''' <summary>
''' Gestisce il calcolo dei cartellini di presenza
''' </summary>
Public Class TimeCardCalc

    ''' <summary>
    ''' Computed by SelectionInfo.SelectionType from which of UserID and UserGroupCode are set; Calc
    ''' throws on Invalid.
    ''' </summary>
    Public Enum SelectionTypeEnum
        ByUserID
        ByUserGroup
        All
        Invalid
    End Enum

    ''' <summary>
    ''' Options for one Calc run. UserID 0 with an empty or null UserGroupCode selects all users,
    ''' and setting both is invalid. Arrotondamento is the step handed to the punch list's rounding
    ''' and defaults to 15.
    ''' </summary>
    Public Class SelectionInfo
        Public UserID As Integer = 0
        Public UserGroupCode As String = Nothing
        ''' <summary>
        ''' Used only by the All and ByUserGroup queries; the single-user query ignores the Active
        ''' flag.
        ''' </summary>
        Public FiredUsersToo As Boolean = False
        ''' <summary>
        ''' Calc treats this as the first day of the month: it adds time to it for the punch window
        ''' but walks days from its Year and Month only, so a mid-month value makes the window and
        ''' the listed days disagree.
        ''' </summary>
        Public Month As Date
        Public ShowOrigTimbs As Boolean = False
        Public Arrotondamento As Integer = 15
        Public GroupByTerm As Boolean = False
        Public HideEmpty As Boolean = True

        ''' <summary>
        ''' Leaves the display options at their field defaults; LoadLastUsedValues reads the stored
        ''' ones.
        ''' </summary>
        Public Shared Function CreateForAllUsers(ByVal Month As Date)
            Dim S As New SelectionInfo
            S.UserID = 0
            S.UserGroupCode = Nothing
            S.Month = Month
            Return S
        End Function

        Public Shared Function CreateForSingleUser(ByVal UserID As Integer, ByVal Month As Date)
            Dim S As New SelectionInfo
            S.UserID = UserID
            S.UserGroupCode = Nothing
            S.Month = Month
            Return S
        End Function

        Public Shared Function CreateForUserGroup(ByVal UserGroupCode As String, ByVal Month As Date)
            Dim S As New SelectionInfo
            S.UserID = 0
            S.UserGroupCode = UserGroupCode
            S.Month = Month
            Return S
        End Function

        ''' <summary>
        ''' Example: UserID 5 with code A01 has both set and gives Invalid; a null code counts as
        ''' empty.
        ''' </summary>
        Public ReadOnly Property SelectionType() As SelectionTypeEnum
            Get
                If Me.UserID = 0 AndAlso If(Me.UserGroupCode, "").Length = 0 Then Return SelectionTypeEnum.All
                If Me.UserID = 0 AndAlso If(Me.UserGroupCode, "").Length > 0 Then Return SelectionTypeEnum.ByUserGroup
                If Me.UserID <> 0 AndAlso If(Me.UserGroupCode, "").Length = 0 Then Return SelectionTypeEnum.ByUserID
                Return SelectionTypeEnum.Invalid
            End Get
        End Property

        ''' <summary>
        ''' Reads the options saved in configuration, with the same defaults as the field
        ''' initializers; Arrot is read as text and converted on assignment.
        ''' </summary>
        Public Sub LoadLastUsedValues()
            Me.ShowOrigTimbs = DB.GetConfigBoolean("CartShowOrig", False)
            Me.Arrotondamento = DB.GetConfig("Arrot", "15")
            Me.GroupByTerm = DB.GetConfigBoolean("CartGroupByTerm", False)
            Me.HideEmpty = DB.GetConfigBoolean("CartHideEmpty", True)
        End Sub

        ''' <summary>
        ''' Picks its text by testing UserGroupCode for Nothing rather than for length, so with
        ''' UserID 0 an empty code is described as a group selection while SelectionType reports
        ''' All.
        ''' </summary>
        Public Overrides Function ToString() As String
            If Me.UserID = 0 AndAlso Not Me.UserGroupCode Is Nothing Then
                Return String.Format("Selezione per gruppo cod {0}, anche licenziati: {1}, mese: {2:yyyy-MM}, mostra timb.orig: {3}, arrotondamento: {4}, raggruppa per term: {5}, nascondi cartellini vuoti: {6}", _
                    Me.UserGroupCode, Me.FiredUsersToo, Me.Month, Me.ShowOrigTimbs, Me.Arrotondamento, Me.GroupByTerm, Me.HideEmpty)
            ElseIf Me.UserID <> 0 AndAlso If(Me.UserGroupCode, "").Length = 0 Then
                Return String.Format("Selezione per utente id {0}, mese: {1:yyyy-MM}, mostra timb.orig: {2}, arrotondamento: {3}, raggruppa per term: {4}, nascondi cartellini vuoti: {5}", _
                    Me.UserID, Me.Month, Me.ShowOrigTimbs, Me.Arrotondamento, Me.GroupByTerm, Me.HideEmpty)
            ElseIf Me.UserID = 0 AndAlso Me.UserGroupCode Is Nothing Then
                Return String.Format("Selezione di tutti gli utenti, anche licenziati: {0}, mese: {1:yyyy-MM}, mostra timb.orig: {2}, arrotondamento: {3}, raggruppa per term: {4}, nascondi cartellini vuoti: {5}", _
                    Me.FiredUsersToo, Me.Month, Me.ShowOrigTimbs, Me.Arrotondamento, Me.GroupByTerm, Me.HideEmpty)
            Else
                Return String.Format("Selezione con combinazione non valida. UserID: {0}, UserGroupCode: {1}, anche licenziati: {2}, mese: {3:yyyy-MM}, mostra timb.orig: {4}, arrotondamento: {5}, raggruppa per term: {6}, nascondi cartellini vuoti: {7}", _
                                     Me.UserID, Me.UserGroupCode, Me.FiredUsersToo, Me.Month, Me.ShowOrigTimbs, Me.Arrotondamento, Me.GroupByTerm, Me.HideEmpty)
            End If
        End Function
    End Class

    ''' <summary>
    ''' When set, subreport events reach handlers on this form's thread.
    ''' </summary>
    Public SynchronizingForm As Form
    ''' <summary>
    ''' Created by InitLocalReport and bound to the report's Cartellini source; Calc fills it in
    ''' place, so it must exist before Calc runs.
    ''' </summary>
    Public CartellinoDataSet As CartellinoDataSet
    Public Report As LocalReport
    ''' <summary>
    ''' Raised for each subreport after its Days source has been added, so handlers can add further
    ''' sources to e.
    ''' </summary>
    Public Event CartellinoSubreportProcessing(ByVal sender As Object, ByVal e As SubreportProcessingEventArgs)
    Private Delegate Sub OnCartellinoSubreportProcessingDelegate(ByVal e As SubreportProcessingEventArgs)
    ''' <summary>
    ''' Points back to OnCartellinoSubreportProcessing so Invoke can run it again on the form's
    ''' thread, where InvokeRequired is false and the event is raised.
    ''' </summary>
    Private ReadOnly OnCartellinoSubreportProcessingMarshaller As OnCartellinoSubreportProcessingDelegate

    Public Sub New(Optional ByVal SynchronizingForm As Form = Nothing)
        OnCartellinoSubreportProcessingMarshaller = AddressOf OnCartellinoSubreportProcessing
        Me.SynchronizingForm = SynchronizingForm
    End Sub

    ''' <summary>
    ''' Returns True only if at least one Cartellini row was added. It returns False when no user
    ''' matches, or when HideEmpty is set and no user has punches. Throws ArgumentException for an
    ''' unknown group code or an invalid selection.
    ''' </summary>
    Public Function Calc(ByVal Selection As SelectionInfo) As Boolean
        Dim DM As New DataMaster(ConnectionString, DataMaster.DataProviderEnum.Sqlite)
        Dim DaySummary As DaySummaryInfo
        Dim MonthSummary As MonthSummaryInfo
        Dim Timbs As IEnumerable(Of TimbEditResultInfo)
        Dim dt As DataTable
        Dim sql As String
        Dim Cartellino As CartellinoDataSet.CartelliniRow
        Dim Giorno As CartellinoDataSet.DaysRow
        Dim TimbList As TimbEditResultInfoList
        Dim TimbListTerm As TimbEditResultInfoList
        Dim [Date] As Date
        Dim TimbNo As Integer
        Dim UserGroupID As Integer
        Dim Result As Boolean = False

        Try
            '---------------------------------------------------------
            Select Case Selection.SelectionType
                Case TimeCardCalc.SelectionTypeEnum.All
                    ' Without FiredUsersToo only users with a nonzero Active flag are taken;
                    ' ordering by surname, then name, sets the order of the cards.
                    sql = String.Concat("SELECT * FROM [Users] ", If(Selection.FiredUsersToo, "", "WHERE [Active] <> 0 "), "ORDER BY [Surname], [Name];")
                Case TimeCardCalc.SelectionTypeEnum.ByUserGroup
                    ' A result of 0 is taken to mean that no group has this code.
                    UserGroupID = CInt(DM.ExecuteScalar("SELECT ID FROM UsersGroups WHERE Code = @Code", 0, DM.CreateParameter("@Code", DbType.String, Selection.UserGroupCode)))
                    If UserGroupID = 0 Then Throw New ArgumentException(String.Format(My.Resources.Lang.InexistantUsersGroupCode, Selection.UserGroupCode))
                    ' CStr: four Object arguments would bind the vararg Concat overload, which Mono refuses.
                    sql = String.Concat("SELECT * FROM [Users] WHERE [Group] = ", CStr(UserGroupID), If(Selection.FiredUsersToo, "", " AND [Active] <> 0"), " ORDER BY [Surname], [Name];")
                Case TimeCardCalc.SelectionTypeEnum.ByUserID
                    ' One user by ID, whatever its Active flag.
                    sql = String.Concat("SELECT * FROM [Users] WHERE ID = ", Selection.UserID)
                Case Else
                    Throw New ArgumentException(String.Format("Tipo di selezione invalida: {0}", Selection))
            End Select

            dt = DM.GetDataTable(sql)

            With Me.CartellinoDataSet
                ' Drops the cards of any earlier run, so the report shows only this selection.
                .Clear()
                ' For each user, punches are loaded from Month plus Config.VirtualMidnightTime up
                ' to the same time one month later, so the window follows the configured midnight
                ' rather than 00:00.
                For Each RowUser As DataRow In dt.Rows
                    '---------------------------------------------------------
                    TimbList = TimbEditResultInfoList.LoadFromDB(RowUser("ID"), Selection.Month + Config.VirtualMidnightTime, Selection.Month.AddMonths(1) + Config.VirtualMidnightTime, 0, True, Config.ShowWorkcodeTimbs)

                    '---------------------------------------------------------

                    If Not Selection.GroupByTerm Then
                        'Calcola il cartellino mensile complessivo dell'utente
                        If TimbList.Count > 0 OrElse Not Selection.HideEmpty Then
                            ' Rounding comes before the summary, so the month totals and the daily
                            ' hours below use the rounded times.
                            TimbList.Arrotonda(Selection.Arrotondamento)
                            MonthSummary = TimbList.CalcMonthSummary(Selection.Month.Year, Selection.Month.Month)
                            ' The overall card leaves term code and name empty and stores TermID
                            ' 0. Its Days rows also carry TermID 0, which is what lets the
                            ' subreport filter find them.
                            Cartellino = .Cartellini.AddCartelliniRow(RowUser("ID"), RowUser("Code"), Selection.Month, RowUser("Name"), RowUser("Surname"), RowUser("Picture"), RowUser("Active"), _
                                                                      MonthSummary.UserWorkedDays, MonthSummary.MonthDays, MonthSummary.WorkingDays, MonthSummary.Holidays, SHA.TimeSpanFormat(MonthSummary.UserWorkedTime, SHA.TimeSpanSymbols.HH_MM, SHA.TimeSpanPart.Hours, SHA.TimeSpanPart.Minutes), "", "", 0, Selection.Month.ToString("MMMM yyyy"), Now)

                            'Scorre tutti i giorni del mese
                            For Day As Integer = 1 To Date.DaysInMonth(Selection.Month.Year, Selection.Month.Month)
                                ' One Days row per calendar day, for example 30 rows for a 30-day
                                ' month, including days without punches.
                                [Date] = New Date(Selection.Month.Year, Selection.Month.Month, Day)
                                Giorno = .Days.NewDaysRow
                                Giorno.UserID = Cartellino.UserID
                                Giorno.Month = Selection.Month
                                Giorno.TermID = 0
                                Giorno.Day = [Date]
                                Timbs = TimbList.GetByDay([Date])
                                ' Slots Timb1 to Timb8 fill in order. A deleted punch is skipped
                                ' without using a slot, and punches after the eighth are not
                                ' shown.
                                TimbNo = 1
                                For Each Timb As TimbEditResultInfo In Timbs
                                    If Not Timb.IsDeleted Then
                                        ' With ShowOrigTimbs, an edited punch shows its edit's
                                        ' time and an unedited one its original time; otherwise
                                        ' the result time is shown.
                                        Giorno("Timb" & TimbNo) = If(Selection.ShowOrigTimbs, If(Timb.EditTimb IsNot Nothing, Timb.EditTimb.DateTime, Timb.OrigDateTime), Timb.ResultDateTime(False))
                                        Giorno("Timb" & TimbNo & "IsOrig") = Timb.IsOriginal
                                        TimbNo = TimbNo + 1
                                        If TimbNo > 8 Then Exit For
                                    End If
                                Next
                                ' The day summary reads the whole rounded list, so punches beyond
                                ' the eighth slot still count in WorkedHours.
                                DaySummary = TimbList.GetDaySummary([Date])
                                Giorno.WorkedHours = SHA.TimeSpanFormat(DaySummary.UserWorkedTime, SHA.TimeSpanSymbols.HH_MM, SHA.TimeSpanPart.Hours, SHA.TimeSpanPart.Minutes)
                                .Days.AddDaysRow(Giorno)
                            Next
                            Result = True
                        End If
                        '---------------------------------------------------------
                    Else
                        'Calcola il cartellino mensile scorporato per ogni term
                        For Each Term As ZTerm In Terms.Devices
                            ' Only terminals in Terms.Devices get a card, and only when the user
                            ' has punches on that terminal, whatever HideEmpty says; a user with
                            ' no punches gets no card in this mode.
                            TimbListTerm = TimbList.GetByTermID(Term.Info.ID)
                            If TimbListTerm.Count > 0 Then
                                ' Rounding and the summary apply to this terminal's punches only,
                                ' so each card totals its own device.
                                TimbListTerm.Arrotonda(Selection.Arrotondamento)
                                MonthSummary = TimbListTerm.CalcMonthSummary(Selection.Month.Year, Selection.Month.Month)

                                ' Shows the terminal's name when NameRequested is set, otherwise
                                ' its address, and stores its ID as the card's TermID.
                                Cartellino = .Cartellini.AddCartelliniRow(RowUser("ID"), RowUser("Code"), Selection.Month, RowUser("Name"), RowUser("Surname"), RowUser("Picture"), RowUser("Active"), _
                                    MonthSummary.UserWorkedDays, MonthSummary.MonthDays, MonthSummary.WorkingDays, MonthSummary.Holidays, SHA.TimeSpanFormat(MonthSummary.UserWorkedTime, SHA.TimeSpanSymbols.HH_MM, SHA.TimeSpanPart.Hours, SHA.TimeSpanPart.Minutes), Term.Info.Code, If(Term.NameRequested, Term.Name, Term.Address), Term.Info.ID, Selection.Month.ToString("MMMM yyyy"), Now)

                                'Scorre tutti i giorni del mese
                                For Day As Integer = 1 To Date.DaysInMonth(Selection.Month.Year, Selection.Month.Month)
                                    [Date] = New Date(Selection.Month.Year, Selection.Month.Month, Day)
                                    Giorno = .Days.NewDaysRow
                                    Giorno.UserID = Cartellino.UserID
                                    Giorno.Month = Selection.Month
                                    ' Must equal the card's TermID so the subreport filter pairs
                                    ' these days with this card.
                                    Giorno.TermID = Term.Info.ID
                                    Giorno.Day = [Date]
                                    Timbs = TimbListTerm.GetByDay([Date])
                                    TimbNo = 1
                                    For Each Timb As TimbEditResultInfo In Timbs
                                        If Not Timb.IsDeleted Then
                                            Giorno("Timb" & TimbNo) = If(Selection.ShowOrigTimbs, If(Timb.EditTimb IsNot Nothing, Timb.EditTimb.DateTime, Timb.OrigDateTime), Timb.ResultDateTime(False))
                                            Giorno("Timb" & TimbNo & "IsOrig") = Timb.IsOriginal
                                            TimbNo = TimbNo + 1
                                            If TimbNo > 8 Then Exit For
                                        End If
                                    Next
                                    DaySummary = TimbListTerm.GetDaySummary([Date])
                                    Giorno.WorkedHours = SHA.TimeSpanFormat(DaySummary.UserWorkedTime, SHA.TimeSpanSymbols.HH_MM, SHA.TimeSpanPart.Hours, SHA.TimeSpanPart.Minutes)
                                    .Days.AddDaysRow(Giorno)
                                Next
                                Result = True
                            End If
                        Next
                    End If
                Next
            End With
        Finally
            '-----------------------------------
            DM.CloseConnection()
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Must run before Calc. GroupByTerm is meant to match the Selection.GroupByTerm later passed
    ''' to Calc, because the layout is chosen here and the card rows are built there.
    ''' </summary>
    Public Sub InitLocalReport(ByVal Report As LocalReport, ByVal GroupByTerm As Boolean)
        Me.Report = Report

        Report.EnableHyperlinks = True
        If GroupByTerm Then
            Report.ReportEmbeddedResource = "ZENMEFEN.PELLERIACom.CartellinoReportByTerm.rdlc"
        Else
            Report.ReportEmbeddedResource = "ZENMEFEN.PELLERIACom.CartellinoReport.rdlc"
        End If

        Report.EnableExternalImages = True
        ' External images are enabled so these file URIs can load; an unset filename passes an
        ' empty string instead.
        Report.SetParameters(New ReportParameter("LogoFilename", If(Custom.LogoFilename <> "", "file:\\\" & Custom.LogoFilename, "")))
        Report.SetParameters(New ReportParameter("QRCodeFilename", If(Custom.ReportQRCodeFilename <> "", "file:\\\" & Custom.ReportQRCodeFilename, "")))
        Report.SetParameters(New ReportParameter("SoftwareName", Custom.SoftwareName))
        Report.SetParameters(New ReportParameter("CompanyName", Custom.CompanyName))
        Report.SetParameters(New ReportParameter("CompanyURL", Custom.CompanyURL))

        '------------------------------------ Cartellino
        Me.CartellinoDataSet = New CartellinoDataSet
        ' A fresh dataset has just replaced the old one, so cards from an earlier Calc are gone;
        ' clearing the sources leaves only this dataset bound under the name Cartellini.
        If Report.DataSources.Count > 0 Then Report.DataSources.Clear()
        Report.DataSources.Add(New ReportDataSource("Cartellini", Me.CartellinoDataSet.Cartellini))
        ' Removed first: a LocalReport used again must not raise the handler once per earlier call.
        RemoveHandler Report.SubreportProcessing, AddressOf Cartellino_SubreportProcessing
        AddHandler Report.SubreportProcessing, AddressOf Cartellino_SubreportProcessing
    End Sub

    ''' <summary>
    ''' Runs for each subreport instance. Parameters must arrive as UserID, Month and TermID in that
    ''' order, and any other names throw.
    ''' </summary>
    Private Sub Cartellino_SubreportProcessing(sender As Object, e As Microsoft.Reporting.WinForms.SubreportProcessingEventArgs)

        'Crea in automatico la relazione figlio Days coi parametri passati dal report principale in relazione ai loro valori
        If e.Parameters(0).Name <> "UserID" OrElse e.Parameters(1).Name <> "Month" OrElse e.Parameters(2).Name <> "TermID" Then Throw New ApplicationException("Subreports parameter names error")
        ' Filters the Days table by the three values, turning the month into a filter literal with
        ' GetFilterValue, and exposes the rows as the subreport's Days source.
        e.DataSources.Add(New ReportDataSource("Days", DataMaster.GetDataTable(Me.CartellinoDataSet.Days, "UserID = " & e.Parameters(0).Values(0) & " AND Month = " & DataMaster.GetFilterValue(CDate(e.Parameters(1).Values(0))) & " AND TermID = " & e.Parameters(2).Values(0))))

        'Poi notifica l'evento al chiamante perchè può contenere ulteriori impostazioni, ad esempio può essere qui riempito il report interno
        OnCartellinoSubreportProcessing(e)
    End Sub

    ''' <summary>
    ''' Overridable so a subclass can handle the subreport itself. It runs after the Days source is
    ''' in e.
    ''' </summary>
    Protected Overridable Sub OnCartellinoSubreportProcessing(ByVal e As SubreportProcessingEventArgs)
        ' From a thread other than the form's own, the event is marshalled with Invoke and this
        ' waits for the handlers to finish. Otherwise it is raised directly.
        If SynchronizingForm IsNot Nothing AndAlso SynchronizingForm.InvokeRequired Then
            SynchronizingForm.Invoke(OnCartellinoSubreportProcessingMarshaller, e)
        Else
            RaiseEvent CartellinoSubreportProcessing(Me, e)
        End If
    End Sub

End Class
