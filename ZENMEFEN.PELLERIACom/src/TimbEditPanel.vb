' Shows one month of Timbs for a single user, optionally filtered by device, with one
' DayTimbsEditControl per day and monthly totals underneath. Load fills the combos, builds the
' arrow images, fixes the navigable month range and then assigns CurrentMonth, which triggers the
' first reload. The month, year, user, device and Arrot combos, the property setters and each day
' control's Changed event all end in OnSelectionChanged, which reloads from the database, resizes
' the day-control list, applies Arrotonda, pushes the data to each day and refreshes the totals.
' The Loading flag starts True and stays set while combos are assigned from code, so their
' SelectedIndexChanged handlers skip the reload and it runs only once.
Imports ZENMEFEN.DaoExt
Imports ZENMEFEN.Drawing2.BitmapEffects
Imports ZENMEFEN.ObjectExtensions
Imports ZENMEFEN.PELLERIACom.TimbDataAdapter
Imports ZENMEFEN.SHA
Imports ZENMEFEN.ZLib

Public Class TimbEditPanel
    Inherits PanelBase

    ' Reference immagini per le frecce "avanti" e "indietro"
    Private PrevMonthNormalImage As Bitmap
    Private PrevMonthOverImage As Bitmap
    Private PrevMonthDisabledImage As Bitmap
    Private NextMonthNormalImage As Bitmap
    Private NextMonthOverImage As Bitmap
    Private NextMonthDisabledImage As Bitmap

    ' Primo e ultimo giorno indicizzato
    Private MinTimbDate As Date
    ''' <summary>
    ''' Both bounds are set to day 1 in Load, so comparing them with CurrentMonth (also day 1)
    ''' compares whole months.
    ''' </summary>
    Private MaxTimbDate As Date

    ' Proprietà interne
    Private pCurrentUserID As Integer = 0
    Private pFilterByTermID As Integer = 0
    ''' <summary>
    ''' Always stored as the 1st of a month. The setter normalizes every assigned value the same
    ''' way.
    ''' </summary>
    Private pCurrentMonth As Date = New Date(Now.Year, Now.Month, 1)

    ' Lista dati timbratura
    Private Timbs As TimbEditResultInfoList
    ' Lista controlli timbratura
    Private DayControls As New List(Of DayTimbsEditControl)

    ' Flag di caricamento in corso
    Private Loading As Boolean = True

    ''' <summary>
    ''' Moving focus here before the panel closes makes the control that had focus receive its Leave
    ''' events first.
    ''' </summary>
    Private Sub TimbEditPanel_Closing() Handles Me.Closing
        MonthComboBox.Focus()
    End Sub

    Private Sub TimbEditPanel_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            UI.RegisterContainerControl(Me)
            UI.RegisterControl(MonthResetLinkLabel, My.Resources.Undo32)
            UI.RegisterControl(PrevMonthLabel, My.Resources.ArrowLeft96)
            UI.RegisterControl(NextMonthLabel, My.Resources.ArrowRight96)

            UI.ResizeComponents(Me.FindForm)

            Dim ArrotItems As ComboBox.ObjectCollection = ArrotComboBox.Items
            ArrotItems.Add(New IDText(Of Integer)(0, My.Resources.Lang.NoneMasculine))
            ArrotItems.Add(New IDText(Of Integer)(5, My.Resources.Lang.Arrot5minutes))
            ArrotItems.Add(New IDText(Of Integer)(15, My.Resources.Lang.Arrot15minutes))
            ArrotItems.Add(New IDText(Of Integer)(30, My.Resources.Lang.Arrot30minutes))
            ArrotItems.Add(New IDText(Of Integer)(60, My.Resources.Lang.Arrot1hour))
            ' The saved "Arrot" value (default "15") is matched against the IDs 0, 5, 15, 30 and
            ' 60. For example, a stored "10" finds no match and gives -1, so the fallback selects
            ' index 0. A non-numeric value makes CInt throw, and the catch below handles it.
            ArrotComboBox.SelectedIndex = IDText(Of Integer).FindIndexByID(ArrotComboBox, CInt(GetConfig("Arrot", "15")), -1)
            If ArrotComboBox.SelectedIndex = -1 Then
                ArrotComboBox.SelectedIndex = 0
            End If

            ' Crea le immagini colorizzate per Hover
            PrevMonthNormalImage = CType(PrevMonthLabel.Image, Bitmap)
            NextMonthNormalImage = CType(NextMonthLabel.Image, Bitmap)
            ' The normal images are taken from the labels before any swap happens. Hover tints
            ' with HotTrack at alpha 128, and the disabled look tints with Control at alpha 180.
            PrevMonthOverImage = AlphaColorize(PrevMonthNormalImage, Color.FromArgb(128, SystemColors.HotTrack))
            NextMonthOverImage = AlphaColorize(NextMonthNormalImage, Color.FromArgb(128, SystemColors.HotTrack))
            PrevMonthDisabledImage = AlphaColorize(PrevMonthNormalImage, Color.FromArgb(180, SystemColors.Control))
            NextMonthDisabledImage = AlphaColorize(NextMonthNormalImage, Color.FromArgb(180, SystemColors.Control))

            ' Truncates to the 1st of the month, so the 17th of a month becomes the 1st. The year
            ' combo then gets every year from that one up to the current year, inclusive.
            MinTimbDate = GetMinTimbDate(Now)
            MinTimbDate = New Date(MinTimbDate.Year, MinTimbDate.Month, 1)
            MaxTimbDate = New Date(Now.Year, Now.Month, 1)
            For YearIdx As Integer = MinTimbDate.Year To MaxTimbDate.Year
                YearComboBox.Items.Add(YearIdx)
            Next

            DipComboBox.BeginUpdate()
            ' Lists active users as "Surname Name", with nulls turned into empty strings.
            ' Selecting index 0 raises DipComboBox_SelectedIndexChanged, which stores
            ' pCurrentUserID even though Loading suppresses the reload.
            DM.FillListControl("SELECT ID, ifnull(Surname, '') || ' ' || ifnull(Name, '') AS Descr FROM Users WHERE Active <> 0 ORDER BY Surname, Name;", DipComboBox, GetType(Integer), True)
            If DipComboBox.Items.Count > 0 Then
                DipComboBox.SelectedIndex = 0
            End If

            ' ID 0 is the "all devices" entry. OnSelectionChanged treats pFilterByTermID = 0 as
            ' "no device filter".
            TermComboBox.Items.Add(New IDText(Of Integer)(0, "-- " + My.Resources.Lang.AllMasculine.ToUpper + " --"))
            DM.FillListControl("SELECT ID, ifnull(Name, URI) FROM Devices WHERE Active <> 0 ORDER BY Code, ID", TermComboBox, GetType(Integer), False)
            TermComboBox.SelectedIndex = IDText(Of Integer).FindIndexByID(TermComboBox, 0, -1)

            ' Reassigning the current value runs the setter. The setter syncs the month and year
            ' combos and the arrow states, then performs the single initial load.
            CurrentMonth = pCurrentMonth
        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorLoading)
        Finally
            DipComboBox.EndUpdate()
            Loading = False
            DM.CloseConnection()
        End Try
    End Sub

    Public Property CurrentMonth As Date
        Get
            Return pCurrentMonth
        End Get
        Set
            ' Saves the caller's Loading state so that, when Load is already running, this setter
            ' does not clear the flag too early. Setting the combos below raises their handlers,
            ' which would otherwise call this setter again.
            Dim AlreadyLoading As Boolean = Loading
            Try
                Loading = True
                pCurrentMonth = New Date(Value.Year, Value.Month, 1)

                ' Month index 0 stands for January, which matches the +1 used in the combo
                ' handlers.
                MonthComboBox.SelectedIndex = Value.Month - 1
                YearComboBox.SelectedItem = Value.Year

                ' For example, when CurrentMonth equals MinTimbDate the back arrow is disabled.
                ' Changing Enabled raises EnabledChanged, which swaps the arrow image.
                PrevMonthLabel.Enabled = CurrentMonth > MinTimbDate
                NextMonthLabel.Enabled = CurrentMonth < MaxTimbDate
                OnSelectionChanged()
            Finally
                If Not AlreadyLoading Then Loading = False
            End Try
        End Set
    End Property

    Public Property CurrentTerm As ZTerm
        Get
            ' Looks up the device by database ID and passes Nothing as the fallback. Neither this
            ' setter nor CurrentTermID updates TermComboBox or reloads, so a new value takes
            ' effect at the next OnSelectionChanged.
            Return Terms.Devices.GetByDBID(pFilterByTermID, Nothing)
        End Get
        Set
            pFilterByTermID = Value.Info.ID
        End Set
    End Property

    Public Property CurrentTermID As Integer
        Get
            Return pFilterByTermID
        End Get
        Set
            pFilterByTermID = Value
        End Set
    End Property

    Public Property CurrentUserID As Integer
        Get
            Return pCurrentUserID
        End Get
        Set
            Dim AlreadyLoading As Boolean = Loading
            Try
                Loading = True
                pCurrentUserID = Value
                ' If the index changes, DipComboBox_SelectedIndexChanged runs and re-reads
                ' pCurrentUserID from the selection. Loading stops that handler from reloading, so
                ' the reload happens once, on the next line.
                DipComboBox.SelectedIndex = IDText(Of Integer).FindIndexByID(DipComboBox, pCurrentUserID, -1)
                OnSelectionChanged()
            Finally
                If Not AlreadyLoading Then Loading = False
            End Try
        End Set
    End Property

    Public Property CurrentArrotMins As Integer
        Get
            Return IDText(Of Integer).GetSelectedID(ArrotComboBox, 1)
        End Get
        Set
            ArrotComboBox.SelectedIndex = IDText(Of Integer).FindIndexByID(ArrotComboBox, Value, -1)
        End Set
    End Property

    ''' <summary>
    ''' Any edit inside a day reloads the whole month, so Arrotonda and the totals are recalculated
    ''' together.
    ''' </summary>
    Sub DayTimbsEditControl_Changed(sender As Object, e As EventArgs)
        OnSelectionChanged()
    End Sub

    Sub OnSelectionChanged()
        Dim MonthDays = Date.DaysInMonth(pCurrentMonth.Year, pCurrentMonth.Month)
        ContentPanel.SuspendLayout()
        Try
            ' The window runs from the 1st plus VirtualMidnightTime to the next month's 1st plus
            ' the same offset. With a 4-hour offset, for example, it spans the 1st at 04:00 to the
            ' next 1st at 04:00. The last argument is True only when no device filter is set.
            Timbs = TimbEditResultInfoList.LoadFromDB(CurrentUserID, CurrentMonth + Config.VirtualMidnightTime, CurrentMonth.AddMonths(1) + Config.VirtualMidnightTime, pFilterByTermID, pFilterByTermID = 0, Config.ShowWorkcodeTimbs)

            Dim cwControl As DayTimbsEditControl

            ' Controls are reused across months and only their count changes. Going from a 28-day
            ' month to a 31-day month adds indices 28 to 30, and going back removes the last
            ' three.
            If MonthDays > DayControls.Count Then
                For i = DayControls.Count To MonthDays - 1
                    cwControl = New DayTimbsEditControl(New Date(CurrentMonth.Year, CurrentMonth.Month, i + 1), i = 0, ToolTip) With {
                        .Dock = DockStyle.Top
                    }
                    ContentPanel.Controls.Add(cwControl)
                    ' With Dock Top, the front-most control docks last, so bringing each new
                    ' control to the front places it below the earlier days. This keeps the days
                    ' in ascending order from the top.
                    cwControl.BringToFront()
                    AddHandler cwControl.Changed, AddressOf DayTimbsEditControl_Changed
                    DayControls.Add(cwControl)
                    cwControl.UIInit()
                Next
            ElseIf MonthDays < DayControls.Count Then
                Do While DayControls.Count > MonthDays
                    cwControl = DayControls(DayControls.Count - 1)
                    ' The handler is detached before removal so a released control cannot trigger
                    ' further reloads.
                    RemoveHandler cwControl.Changed, AddressOf DayTimbsEditControl_Changed
                    ContentPanel.Controls.Remove(cwControl)
                    DayControls.Remove(cwControl)
                    cwControl.UIDeinit()
                Loop
            End If

            ' Arrotonda runs on the whole list before it is handed to the days, using the minutes
            ' from the Arrot combo.
            Timbs.Arrotonda(CurrentArrotMins)

            For i = 0 To DayControls.Count - 1
                cwControl = DayControls(i)
                ' The suspend and resume pair makes each day refresh only once after both
                ' assignments. Finally resumes refreshing even if SetData throws.
                cwControl.SuspendAutoRefresh()
                Try
                    ' Reused controls still hold the previous month's date, so the date is always
                    ' reassigned.
                    cwControl.DayDate = New Date(CurrentMonth.Year, CurrentMonth.Month, i + 1)
                    cwControl.SetData(Timbs, CurrentUserID, CurrentTermID)
                Finally
                    cwControl.ResumeAutoRefresh(True)
                End Try
            Next

            With Timbs.CalcMonthSummary(CurrentMonth.Year, CurrentMonth.Month)
                TotalTimeValueLabel.Text = TimeSpanFormat(.UserWorkedTime, TimeSpanSymbols.HH_MM, TimeSpanPart.Hours, TimeSpanPart.Minutes)
                WorkedDayValueLabel.Text = .UserWorkedDays
            End With

        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorLoadingTimbsEditSelection)
        Finally
            ' This always pairs with the SuspendLayout above, even when loading fails.
            ContentPanel.ResumeLayout(True)
        End Try
    End Sub

    Private Sub PrevMonthLabel_Click(sender As Object, e As EventArgs) Handles PrevMonthLabel.Click
        MonthComboBox.Focus()
        CurrentMonth = CurrentMonth.AddMonths(-1)
    End Sub

    Private Sub NextMonthLabel_Click(sender As Object, e As EventArgs) Handles NextMonthLabel.Click
        MonthComboBox.Focus()
        CurrentMonth = CurrentMonth.AddMonths(1)
    End Sub

    Private Sub PrevMonthLabel_EnabledChanged(sender As Object, e As EventArgs) Handles PrevMonthLabel.EnabledChanged
        With CType(sender, Label)
            .Image = If(.Enabled, PrevMonthNormalImage, PrevMonthDisabledImage)
        End With
    End Sub

    Private Sub PrevMonthLabel_MouseEnter(sender As Object, e As EventArgs) Handles PrevMonthLabel.MouseEnter
        With CType(sender, Label)
            ' A disabled arrow keeps its disabled image on hover.
            If .Enabled Then .Image = PrevMonthOverImage
        End With
    End Sub
    Private Sub PrevMonthLabel_MouseLeave(sender As Object, e As EventArgs) Handles PrevMonthLabel.MouseLeave
        With CType(sender, Label)
            .Image = If(.Enabled, PrevMonthNormalImage, PrevMonthDisabledImage)
        End With
    End Sub

    Private Sub NextMonthLabel_EnabledChanged(sender As Object, e As EventArgs) Handles NextMonthLabel.EnabledChanged
        With CType(sender, Label)
            .Image = If(.Enabled, NextMonthNormalImage, NextMonthDisabledImage)
        End With
    End Sub

    Private Sub NextMonthLabel_MouseEnter(sender As Object, e As EventArgs) Handles NextMonthLabel.MouseEnter
        With CType(sender, Label)
            If .Enabled Then .Image = NextMonthOverImage
        End With
    End Sub

    Private Sub NextMonthLabel_MouseLeave(sender As Object, e As EventArgs) Handles NextMonthLabel.MouseLeave
        With CType(sender, Label)
            .Image = If(.Enabled, NextMonthNormalImage, NextMonthDisabledImage)
        End With
    End Sub

    Private Sub MonthComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MonthComboBox.SelectedIndexChanged
        ' The date is rebuilt from both combos. When the CurrentMonth setter assigns these combos
        ' itself, Loading prevents re-entry.
        If Not Loading Then CurrentMonth = New Date(CInt(YearComboBox.SelectedItem), MonthComboBox.SelectedIndex + 1, 1)
    End Sub

    Private Sub YearComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles YearComboBox.SelectedIndexChanged
        If Not Loading Then CurrentMonth = New Date(CInt(YearComboBox.SelectedItem), MonthComboBox.SelectedIndex + 1, 1)
    End Sub

    Private Sub DipComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DipComboBox.SelectedIndexChanged
        ' The ID is stored even while Loading is set, so programmatic selections keep
        ' pCurrentUserID in sync.
        pCurrentUserID = IDText(Of Integer).GetSelectedID(DipComboBox, 0)
        If Not Loading Then OnSelectionChanged()
    End Sub

    Private Sub ArrotComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ArrotComboBox.SelectedIndexChanged
        If Not Loading Then
            OnSelectionChanged()
            ' The chosen ID is saved after the reload so that Load restores it next time.
            SetConfig("Arrot", CStr(CType(ArrotComboBox.SelectedItem, IDText(Of Integer)).ID))
        End If
    End Sub

    Private Sub MonthResetLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles MonthResetLinkLabel.LinkClicked
        If MessageBox.Show(My.Resources.Lang.PunchesRestoreRequest_Text,
                           My.Resources.Lang.PunchesRestoreRequest_Title,
                           MessageBoxButtons.OKCancel,
                           MessageBoxIcon.Question,
                           MessageBoxDefaultButton.Button1) <> DialogResult.OK Then Return
        Try
            DM.CreateTransaction()
            ' Deletes the current user's stored edits for the same window that OnSelectionChanged
            ' loads, inside a transaction that is rolled back on failure. The Finally block
            ' reloads the month whether or not the deletion succeeded.
            DeleteTimbEditByUserDateInterval(CurrentUserID, CurrentMonth + Config.VirtualMidnightTime, CurrentMonth.AddMonths(1) + Config.VirtualMidnightTime)
            DM.CommitTransaction()
        Catch ex As Exception
            DM.RollBackTransaction()
            ElabEx(ex, My.Resources.Lang.ErrorRestoringPunches)
        Finally
            OnSelectionChanged()
        End Try
    End Sub

    Private Sub TermComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TermComboBox.SelectedIndexChanged
        ' Index 0 is the "all devices" entry and yields ID 0, which clears the device filter.
        pFilterByTermID = IDText(Of Integer).GetSelectedID(TermComboBox, 0)
        If Not Loading Then OnSelectionChanged()
    End Sub

End Class
