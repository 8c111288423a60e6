''' <summary>
''' Builds monthly time-card reports for one user, one user group or all users, shown in a report
''' viewer. Load fills the lists and restores each option from DB config, and every later option
''' change writes back to config unless Loading is still set. Generate packs the choices into a
''' TimeCardCalc.SelectionInfo, runs Calc.Calc on the BackgroundWorker, and the completion handler
''' refreshes the viewer from the same shared Calc instance. A progress bar counts Calc's
''' subreport-processing events against the rows in its Cartellini table. Choosing a user disables
''' the group list and choosing a group disables the user list.
''' </summary>
Public Class CartelliniPanel
    ' True until Load ends, so the designer's initial values are not saved over the settings.
    Private Loading As Boolean = True
    Private WithEvents Calc As TimeCardCalc

    ''' <summary>
    ''' Setting SelectedIndex or Checked below fires the change handlers, so Loading must be true
    ''' first; Finally clears it even after an error so later changes are still saved.
    ''' </summary>
    Private Sub CartelliniPanel_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Loading = True
            UI.RegisterContainerControl(Me)
            UI.RegisterControl(GenerateButton, My.Resources.Resources.Spunta64)
            FlowLayoutPanel.HorizontalScroll.Visible = False

            UI.ResizeComponents(FindForm())
            ' Runs before the rounding list is filled, and also restores the saved group.
            RefreshCombos()

            ' Each ID becomes Info.Arrotondamento in minutes, with 0 as the "no" entry.
            With ArrotComboBox.Items
                .Add(New IDText(Of Integer)(0, My.Resources.Lang.No.ToLower))
                .Add(New IDText(Of Integer)(5, My.Resources.Lang.Arrot5minutes))
                .Add(New IDText(Of Integer)(15, My.Resources.Lang.Arrot15minutes))
                .Add(New IDText(Of Integer)(30, My.Resources.Lang.Arrot30minutes))
                .Add(New IDText(Of Integer)(60, My.Resources.Lang.Arrot1hour))
            End With

            ' The stored value defaults to "15"; one not in the list, such as "10", finds -1 and
            ' falls back to index 0. A non-numeric value makes CInt throw into the Catch.
            ArrotComboBox.SelectedIndex = IDText(Of Integer).FindIndexByID(ArrotComboBox, CInt(DB.GetConfig("Arrot", "15")), -1)
            If ArrotComboBox.SelectedIndex = -1 Then ArrotComboBox.SelectedIndex = 0

            OrigTimbsCheckBox.Checked = DB.GetConfigBoolean("CartShowOrig", False)

            ' Checking this fires its handler, which disables HideEmptyCheckBox and sets it to
            ' Indeterminate, so the saved hide-empty value is only read when grouping by terminal
            ' is off.
            GroupByTermCheckBox.Checked = DB.GetConfigBoolean("CartGroupByTerm", False)

            ' An empty or unknown code falls back to index 0, the "all" entry.
            GroupComboBox.SelectedIndex = GroupComboBox.FindIndexByID(DB.GetConfig("CartGroup", ""), 0)

            If HideEmptyCheckBox.Enabled Then
                HideEmptyCheckBox.Checked = DB.GetConfigBoolean("CartHideEmpty", True)
            End If

            ' Generate and the background worker both rely on this instance.
            Calc = New TimeCardCalc(ParentForm)
        Catch EEX As Exception
            ElabEx(EEX, My.Resources.Lang.ErrorLoading)
        Finally
            Loading = False
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the user, month and group lists, keeping the current user and month when they still
    ''' exist; Load and the fired-users toggle call it.
    ''' </summary>
    Public Sub RefreshCombos()
        Dim MinTimb As Date
        Dim FirstMonth As Date = New Date(Now.Year, Now.Month, 1)
        ' Read before the lists are rebuilt so they can be reselected afterwards.
        Dim UserID As Integer = IDText(Of Integer).GetSelectedID(UserComboBox, 0)
        Dim MonthS As Date = IDText(Of Date).GetSelectedID(MonthComboBox, FirstMonth)

        Try
            UserComboBox.BeginUpdate()
            GroupComboBox.BeginUpdate()

            'Users
            DM.FillListControl("SELECT ID, ifnull(Surname, '') || ' ' || ifnull(Name, '') AS Descr FROM Users " & If(ShowFiredUsersCheckBox.Checked, "", "WHERE Active <> 0 ") & "ORDER BY Surname, Name;", UserComboBox, GetType(Integer), True)
            UserComboBox.Items.Insert(0, New IDText(Of Integer)(0, "-- " & My.Resources.Lang.AllMasculine & " --"))
            UserComboBox.SelectedIndex = 0

            'Month
            MinTimb = DB.GetMinTimbDate(Now)
            MinTimb = New Date(MinTimb.Year, MinTimb.Month, 1)
            MonthComboBox.Items.Clear()
            While MinTimb <= FirstMonth
                MonthComboBox.Items.Add(New IDText(Of Date)(MinTimb, MinTimb.ToString("yyyy MMMM")))
                MinTimb = MinTimb.AddMonths(1)
            End While

            ' Groups
            DM.FillListControl("SELECT Code, Name FROM UsersGroups ORDER BY Name", GroupComboBox, GetType(String), True)
            GroupComboBox.Items.Insert(0, New IDText(Of String)("", "-- " & My.Resources.Lang.AllMasculine & " --"))

            ' A user no longer listed, e.g. after hiding fired users, falls back to "all".
            UserComboBox.SelectedIndex = IDText(Of Integer).FindIndexByID(UserComboBox, UserID, -1)
            If UserComboBox.SelectedIndex = -1 Then UserComboBox.SelectedIndex = 0

            MonthComboBox.SelectedIndex = IDText(Of Date).FindIndexByID(MonthComboBox, MonthS, -1)
            ' A missing month falls back to the last entry, the current month.
            If MonthComboBox.SelectedIndex = -1 Then MonthComboBox.SelectedIndex = MonthComboBox.Items.Count - 1

            ' Taken from saved config, not from the previous selection.
            GroupComboBox.SelectedIndex = GroupComboBox.FindIndexByID(DB.GetConfig("CartGroup", ""), 0)

            GenerateButton.Enabled = UserComboBox.SelectedIndex >= 0 AndAlso MonthComboBox.SelectedIndex >= 0
        Catch EEX As Exception
            ElabEx(EEX, My.Resources.Lang.ErrorLoading)
        Finally
            ' Paired with BeginUpdate above even when an error occurred.
            UserComboBox.EndUpdate()
            GroupComboBox.EndUpdate()
            DM.CloseConnection()
        End Try
    End Sub

    ''' <summary>
    ''' Collapsing shows the separator, whose click is the way back to the top panel.
    ''' </summary>
    Public Property TopPanelCollapsed As Boolean
        Get
            Return MainSplitContainer.Panel1Collapsed
        End Get
        Set(value As Boolean)
            MainSplitContainer.Panel1Collapsed = value
            HorizontalSeparator.Visible = value
        End Set
    End Property

    Private Sub HorizontalSeparator_Click(sender As Object, e As EventArgs) Handles HorizontalSeparator.Click
        TopPanelCollapsed = False
    End Sub

    Private Sub MainSplitContainer_DoubleClick(sender As Object, e As EventArgs) Handles MainSplitContainer.DoubleClick
        TopPanelCollapsed = True
    End Sub

    Private Sub GenerateButton_Click(sender As Object, e As EventArgs) Handles GenerateButton.Click
        Try
            Dim Info As TimeCardCalc.SelectionInfo

            ' Centres the wait panel, e.g. panel width 800 and wait width 200 gives X 300.
            WaitPanel.Location = New Point(
                (MainSplitContainer.Panel2.Width - WaitPanel.Width) \ 2,
                (MainSplitContainer.Panel2.Height - WaitPanel.Height) \ 2
            )
            WaitPanel.Visible = True

            Calc.InitLocalReport(ReportViewer.LocalReport, GroupByTermCheckBox.Checked)

            ' A chosen user wins over a group, and a group over all users; with no month selected
            ' today's date is used.
            If UserComboBox.GetSelectedID(0) <> 0 Then
                Info = TimeCardCalc.SelectionInfo.CreateForSingleUser(UserComboBox.GetSelectedID(0), MonthComboBox.GetSelectedID(Now.Date))
            ElseIf GroupComboBox.GetSelectedID("").Length > 0 Then
                Info = TimeCardCalc.SelectionInfo.CreateForUserGroup(GroupComboBox.GetSelectedID(""), MonthComboBox.GetSelectedID(Now.Date))
            Else
                Info = TimeCardCalc.SelectionInfo.CreateForAllUsers(MonthComboBox.GetSelectedID(Now.Date))
            End If

            Info.FiredUsersToo = ShowFiredUsersCheckBox.Checked
            Info.ShowOrigTimbs = OrigTimbsCheckBox.Checked
            Info.Arrotondamento = IDText(Of Integer).GetSelectedID(ArrotComboBox, 0)
            Info.GroupByTerm = GroupByTermCheckBox.Checked
            ' Indeterminate, set while grouping by terminal, counts as not hiding.
            Info.HideEmpty = HideEmptyCheckBox.CheckState = CheckState.Checked
            Info.UserGroupCode = GroupComboBox.GetSelectedID("")

            ' Throws if the worker is still busy, which lands in the Catch below.
            BackgroundWorker.RunWorkerAsync(Info)

            TopPanelCollapsed = True
        Catch EEX As Exception
            ElabEx(EEX, My.Resources.Lang.ErrorRequestedOperation)
        End Try
    End Sub

    Private Sub ShowFiredUsersCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ShowFiredUsersCheckBox.CheckedChanged
        RefreshCombos()
    End Sub

    Private Sub BackgroundWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker.DoWork
        ' Runs off the UI thread; an exception here reaches RunWorkerCompleted as e.Error.
        Calc.Calc(e.Argument)
    End Sub

    Private Sub BackgroundWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker.RunWorkerCompleted
        Try
            WaitPanel.Visible = False
            If e.Error IsNot Nothing Then
                ElabEx(e.Error, My.Resources.Lang.ErrorReportElab)
            Else
                CartelliniProgressBar.Value = 0
                ' Each subreport-processing event during the refresh below moves the bar one step
                ' toward this count.
                CartelliniProgressBar.Maximum = Calc.CartellinoDataSet.Cartellini.Count
                CartelliniProgressBar.Visible = True
                ReportViewer.RefreshReport()
                ReportViewer.SetDisplayMode(Microsoft.Reporting.WinForms.DisplayMode.PrintLayout)
            End If
        Catch EEX As Exception
            ElabEx(EEX, My.Resources.Lang.ErrorReportElabEnd)
        End Try
    End Sub

    Private Sub OrigTimbsCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles OrigTimbsCheckBox.CheckedChanged
        If Not Loading Then
            DB.SetConfig("CartShowOrig", OrigTimbsCheckBox.Checked)
        End If
    End Sub

    Private Sub ArrotComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ArrotComboBox.SelectedIndexChanged
        If Not Loading Then
            ' Stored as the minutes ID in text, which Load reads back with CInt.
            DB.SetConfig("Arrot", CStr(CType(ArrotComboBox.SelectedItem, IDText(Of Integer)).ID))
        End If
    End Sub

    Private Sub GroupByTermCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles GroupByTermCheckBox.CheckedChanged
        If Not Loading Then
            DB.SetConfig("CartGroupByTerm", GroupByTermCheckBox.Checked)
        End If
        ' Runs outside the Loading check so the checkbox state is also right during Load.
        HideEmptyCheckBox.Enabled = Not GroupByTermCheckBox.Checked
        If Not HideEmptyCheckBox.Enabled Then
            HideEmptyCheckBox.CheckState = CheckState.Indeterminate
        Else
            HideEmptyCheckBox.CheckState = If(DB.GetConfigBoolean("CartHideEmpty", True), CheckState.Checked, CheckState.Unchecked)
        End If
    End Sub

    Private Sub HideEmptyCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles HideEmptyCheckBox.CheckedChanged
        ' Indeterminate only comes from the grouping handler and must not overwrite the saved
        ' choice.
        If HideEmptyCheckBox.CheckState = CheckState.Indeterminate Then Exit Sub
        If Not Loading Then
            DB.SetConfig("CartHideEmpty", HideEmptyCheckBox.Checked)
        End If
    End Sub

    Private Sub Calc_CartellinoSubreportProcessing(sender As Object, e As Microsoft.Reporting.WinForms.SubreportProcessingEventArgs) Handles Calc.CartellinoSubreportProcessing
        ' Caps the bar at Maximum; once reached it is hidden, which with zero rows happens on the
        ' first event.
        If CartelliniProgressBar.Value < CartelliniProgressBar.Maximum Then
            CartelliniProgressBar.Value += 1
        End If

        If CartelliniProgressBar.Value >= CartelliniProgressBar.Maximum Then
            CartelliniProgressBar.Visible = False
        End If
    End Sub

    Private Sub GroupComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles GroupComboBox.SelectedIndexChanged
        ' An empty code is the "all" entry, so only a real group disables the user list.
        Dim Selected As Boolean = GroupComboBox.GetSelectedID("").Length > 0
        If Not Loading Then
            DB.SetConfig("CartGroup", IDText(Of String).GetSelectedID(GroupComboBox, ""))
        End If
        UserComboBox.Enabled = Not Selected
    End Sub

    Private Sub UserComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles UserComboBox.SelectedIndexChanged
        ' ID 0 is the "all" entry, so only a real user disables the group list.
        Dim Selected As Boolean = UserComboBox.GetSelectedID(0) <> 0
        GroupComboBox.Enabled = Not Selected
    End Sub
End Class
