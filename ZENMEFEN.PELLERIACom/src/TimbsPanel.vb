' Shows attendance punches from TimbsView in a virtual ListView and lets the user filter them by
' date range, user or group, device, download batch and exported state. Filter edits reach
' FilterTimer_Tick either at once or after the FilterTimer delay. FilterTimer_Tick resets the
' toolbar colours, rebuilds the shared QueryWhere and QueryParameters through SetQueryWhere, and
' then calls RefreshTimbs, which sizes the list from a count query. The ListView then pulls rows
' through CacheVirtualItems and RetrieveVirtualItem, both built by GetQuery from that same shared
' state, so SetQueryWhere must run before RefreshTimbs for a new filter to take effect. A context
' menu marks the selected punches as exported or not inside one transaction, and a calendar popup
' fills the date boxes.
Imports System.ComponentModel
Imports ZENMEFEN.Data
Imports ZENMEFEN.ZLib
Imports System.Text
Imports ZENMEFEN.WinForms.Dialogs

Public Class TimbsPanel

    ''' <summary>
    ''' Set by RefreshTimbs so that the next CacheVirtualItems reloads even when the requested range
    ''' is already cached; cleared in that handler's Finally, even if the load fails.
    ''' </summary>
    Private RefreshRequest As Boolean = False

#Region "Selezione Calendario"

    ''' <summary>
    ''' The text box that receives the next date picked in MonthCalendar; reassigned on every
    ''' ShowCalendarSelection call.
    ''' </summary>
    Private CalendarTarget As ToolStripTextBox = Nothing

    ''' <summary>
    ''' Called with Num = 0, it runs once more with Num = 1. On each pass the panel's Location is
    ''' computed from .Width before .Size is set, so only the second pass right-aligns the panel
    ''' using the width just computed.
    ''' </summary>
    Private Sub ShowCalendarSelection(ByVal Target As ToolStripTextBox,
                                      Optional ByVal Num As Byte = 0)

        'Memorizziamo l'obiettivo (textbox) per il successivo aggiornamento alla selezione
        CalendarTarget = Target

        ' Worked sizes at scale factor 1: calendar 227x162, button 139x38, panel 227 x (162+38+5)
        ' = 205, button at x = (227-139)\2 = 44 and y = 162+5 = 167.
        With CalendarPanel

            'Imposta dimensioni buttone annullamento
            MonthCalendar.Size = New Size(227 * UI.GetScaleFactor(Me.FindForm), 162 * UI.GetScaleFactor(Me.FindForm))

            'Porta il calendario all'origine area (Left e Top = 0)
            MonthCalendar.Location = New Point(0, 0)

            'Imposta dimensioni buttone annullamento
            CalendarCancelButton.Size = New Size(139 * UI.GetScaleFactor(Me.FindForm), 38 * UI.GetScaleFactor(Me.FindForm))

            'Posiziona il pannello in relazione al target e al menu
            .Location = New Point(Target.Bounds.Right - .Width,
                                  MainToolStrip.Bottom)

            'Adatta dimensioni
            .Size = New Size(MonthCalendar.Width, MonthCalendar.Height + CalendarCancelButton.Height + 5)

            'Posiziona il buttone annullamento
            CalendarCancelButton.Location = New Point((.Width - CalendarCancelButton.Width) \ 2,
                                                      MonthCalendar.Bottom + 5)

            'Visualizza
            .Visible = True

            ' When the target sits near the left edge, Right - Width is negative; the panel is
            ' clamped so it starts at 0.
            If .Left < 0 Then .Left = 0

            .PerformLayout()

            'Si ricorda la seconda chiamata
            If Num = 0 Then ShowCalendarSelection(Target, 1)

        End With

    End Sub
    ''' <summary>
    ''' Also reached from TimbsListView_MouseDown, so clicking the list hides an open calendar.
    ''' </summary>
    Private Sub CalendarCancelButton_Click(sender As Object, e As EventArgs) Handles CalendarCancelButton.Click
        If CalendarPanel.Visible = True Then
            CalendarPanel.Visible = False
        End If
    End Sub

    Private Sub DateFromSelectToolStripButton_Click(sender As Object, e As EventArgs) Handles DateFromSelectToolStripButton.Click
        ShowCalendarSelection(DateFromToolStripTextBox)
    End Sub

    Private Sub DateToSelectToolStripButton_Click(sender As Object, e As EventArgs) Handles DateToSelectToolStripButton.Click
        ShowCalendarSelection(DateToToolStripTextBox)
    End Sub

    ''' <summary>
    ''' Setting Text also fires DateFilterFields_TextChanged, which starts FilterTimer; calling
    ''' FilterTimer_Tick right away applies the filter now and disables that pending tick. The short
    ''' "d" format is the one DateTime.TryParse reads back in SetQueryWhere.
    ''' </summary>
    Private Sub MonthCalendar_DateSelected(sender As Object, e As DateRangeEventArgs) Handles MonthCalendar.DateSelected
        CalendarTarget.Text = e.Start.Date.ToString("d")
        CalendarPanel.Visible = False
        FilterTimer_Tick(sender, New EventArgs)
    End Sub

#End Region

#Region "Lista timbrature"
    ''' <summary>
    ''' The column Tag is used verbatim as the ORDER BY expression in GetQuery. Clicking the same
    ''' column again does not toggle direction; it only refreshes.
    ''' </summary>
    Private Sub TimbsListView_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles TimbsListView.ColumnClick
        Dim newOrderBy As String = CStr(TimbsListView.Columns(e.Column).Tag)
        If QueryOrderBy <> newOrderBy Then
            QueryOrderBy = newOrderBy
        End If

        ' RefreshTimbs sets RefreshRequest, so the cached items in the old order are reloaded
        ' rather than reused.
        RefreshTimbs()
    End Sub

    Private Sub TimbsListView_MouseDown(sender As Object, e As MouseEventArgs) Handles TimbsListView.MouseDown
        CalendarCancelButton_Click(sender, e)
    End Sub
#End Region

#Region "Combo boxes"

    ''' <summary>
    ''' Refills both combos from active rows and restores the previous selection by ID. In the user
    ''' combo, 0 means all, positive IDs are users and groups are stored negated (group 3 becomes
    ''' -3), which SetQueryWhere turns back into [Group] = 3.
    ''' </summary>
    Private Sub ReloadCombos()
        Try
            'Utenti
            Dim LastUserID = IDText(Of Integer).GetSelectedID(UserToolStripComboBox, 0)
            DM.FillListControl("SELECT ID, Surname || ' ' || Name AS Name FROM Users WHERE Active = 1 ORDER BY Surname, Name;",
                               UserToolStripComboBox,
                               GetType(Integer),
                               True)
            'Con ID 0
            UserToolStripComboBox.Items.Insert(0, New IDText(Of Integer)(0, "-- " + My.Resources.Lang.AllMasculine.ToUpper + " --"))

            'Gruppi come ID negativi
            For Each ug In DB.LoadUsersGroups()
                UserToolStripComboBox.Items.Add(New IDText(Of Integer)(-ug.ID, "GRP: " + ug.Name))
            Next

            ' If the previous ID is no longer present, -1 is passed as the fallback index.
            ' Assigning SelectedIndex can raise SelectedIndexChanged, which runs FilterTimer_Tick.
            UserToolStripComboBox.SelectedIndex = IDText(Of Integer).FindIndexByID(UserToolStripComboBox, LastUserID, -1)

            'Dispositivi
            Dim LastDeviceID = IDText(Of Integer).GetSelectedID(DeviceToolStripComboBox, 0)
            DM.FillListControl("SELECT ID, Name FROM Devices WHERE Active = 1 ORDER BY Name;",
                               DeviceToolStripComboBox,
                               GetType(Integer),
                               True)
            'Con ID 0
            DeviceToolStripComboBox.Items.Insert(0, New IDText(Of Integer)(0, "-- " + My.Resources.Lang.AllMasculine.ToUpper + " --"))
            DeviceToolStripComboBox.SelectedIndex = IDText(Of Integer).FindIndexByID(DeviceToolStripComboBox, LastDeviceID, -1)
        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorLoadingCombos)
        Finally
            ' The connection is closed whether loading succeeded or not.
            DM.CloseConnection()
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Releases the DM connection when the panel closes.
    ''' </summary>
    Private Sub TimbsPanel_Closing() Handles Me.Closing
        DM.CloseConnection()
    End Sub


    ''' <summary>
    ''' Order matters: combos are filled first, then DateFrom is set to the first of the current
    ''' month (any day in March gives 1 March), then the exported combo is set to index 0, which
    ''' SetQueryWhere treats as no filter. Setting DateFrom starts FilterTimer through TextChanged;
    ''' the final direct FilterTimer_Tick loads the list now and stops that timer.
    ''' </summary>
    Private Sub TimbsPanel_Load(sender As Object, e As EventArgs) Handles Me.Load

        'Toolbars
        UI.RegisterContainerControl(Me)
        UI.RegisterToolStrip(MainToolStrip, 16)
        UI.RegisterToolStrip(CommandsToolStrip, 16)

        'Pulsanti
        UI.RegisterControl(CalendarCancelButton, My.Resources.Cancel32)

        'Componenti grafici
        UI.ResizeComponents(Me.FindForm)

        'Combo
        ReloadCombos()

        'Valori iniziali filtro date
        DateFromToolStripTextBox.Text = New DateTime(Now.Year, Now.Month, 1).ToString("d")

        'Valore iniziale filtro esportate
        ExportedToolStripComboBox.SelectedIndex = 0

        'Primo caricamento
        FilterTimer_Tick(sender, New EventArgs)

    End Sub


#Region "Lista timbrature"
    Private Const QueryBase As String = "FROM TimbsView"
    ''' <summary>
    ''' Initial sort column; replaced by the clicked column's Tag in TimbsListView_ColumnClick.
    ''' </summary>
    Private QueryOrderBy As String = "DateTime"
    ''' <summary>
    ''' Either "" or "WHERE ..."; rebuilt only by SetQueryWhere and shared by GetQuery,
    ''' GetCountQuery and ExportToolStripButton_Click.
    ''' </summary>
    Private QueryWhere As String = ""
    ''' <summary>
    ''' Offset first, then row count: {0} is the start index and {1} is the number of rows.
    ''' </summary>
    Private Const QueryLimit As String = "LIMIT {0}, {1}"
    ''' <summary>
    ''' List index of CacheItems(0); the cache covers CacheItemsFirstIndex to CacheItemsFirstIndex +
    ''' CacheItems.Count - 1.
    ''' </summary>
    Private CacheItemsFirstIndex As Integer = 0
    Private CacheItems As New List(Of ListViewItem)
    ''' <summary>
    ''' Parameter objects matching the @ names in QueryWhere; the same instances are added to every
    ''' command built from it.
    ''' </summary>
    Private QueryParameters As New List(Of IDataParameter)
    Private Function GetQuery(ByVal StartIndex As Integer, ByVal MaxRecords As Integer) As IDbCommand
        Dim query As IDbCommand = DM.CreateCommand("SELECT * " +
                                                   QueryBase + " " +
                                                   QueryWhere + " " +
                                                   If(QueryOrderBy.Length > 0, "ORDER BY " + QueryOrderBy, "") + " " +
                                                   String.Format(QueryLimit, StartIndex, MaxRecords) + ";")
        For Each p In QueryParameters
            query.Parameters.Add(p)
        Next

        Return query
    End Function
    ''' <summary>
    ''' Uses the same WHERE and parameters as GetQuery, without ORDER BY or LIMIT; RefreshTimbs uses
    ''' the result as VirtualListSize.
    ''' </summary>
    Private Function GetCountQuery() As IDbCommand
        Dim query As IDbCommand = DM.CreateCommand("SELECT COUNT(*) AS Num " +
                                                   QueryBase + " " +
                                                   QueryWhere + ";")
        For Each p In QueryParameters
            query.Parameters.Add(p)
        Next

        Return query
    End Function
    ''' <summary>
    ''' Each active condition is prefixed with " AND " only when one already exists. Dates and
    ''' Exported are passed as parameters, while the ID filters are written into the text as
    ''' integers. A date box that fails TryParse adds no condition at all.
    ''' </summary>
    Private Sub SetQueryWhere()
        Dim sb As New StringBuilder
        Dim value As String
        Dim DateValue As DateTime

        ' Cleared first so parameters from the previous filter don't stay attached to the new
        ' WHERE.
        QueryParameters.Clear()

        ' Data /ora
        value = DateFromToolStripTextBox.Text.Trim
        If value <> "" AndAlso DateTime.TryParse(value, DateValue) Then
            'Range date
            If sb.Length > 0 Then sb.Append(" AND ")
            sb.Append("DateTime >= @DateFrom")
            QueryParameters.Add(DM.CreateParameter("@DateFrom", DbType.DateTime, DateValue))
        End If

        value = DateToToolStripTextBox.Text.Trim
        If value <> "" AndAlso DateTime.TryParse(value, DateValue) Then
            'Range date
            If sb.Length > 0 Then sb.Append(" AND ")
            sb.Append("DateTime < @DateTo")
            ' The end date is exclusive and moved one day on: "To 31 Jan" becomes DateTime < 1 Feb
            ' 00:00, so every punch made on 31 Jan is included.
            QueryParameters.Add(DM.CreateParameter("@DateTo", DbType.DateTime, DateValue.Date.AddDays(1)))
        End If

        ' Utente
        Dim UserID As Integer = IDText(Of Integer).GetSelectedID(UserToolStripComboBox, 0)
        ' The sign selects the column: positive filters on UserID, negative on [Group] with the
        ' sign removed, and 0 adds nothing.
        If UserID > 0 Then
            'Utente
            If sb.Length > 0 Then sb.Append(" AND ")
            sb.Append("UserID = " + CStr(UserID))
        ElseIf UserID < 0 Then
            'Gruppo (con segno -)
            If sb.Length > 0 Then sb.Append(" AND ")
            sb.Append("[Group] = " + CStr(-UserID))
        End If

        'Dispositivo
        Dim DeviceID As Integer = IDText(Of Integer).GetSelectedID(DeviceToolStripComboBox, 0)
        If DeviceID > 0 Then
            If sb.Length > 0 Then sb.Append(" AND ")
            sb.Append("DeviceID = " + CStr(DeviceID))
        End If

        'Lotto download
        Dim DownloadBatchID As Integer = 0
        ' The Tag is set by BatchBrowseToolStripButton_Click; Nothing or 0 means no batch filter.
        If BatchToolStripTextBox.Tag IsNot Nothing Then DownloadBatchID = CInt(BatchToolStripTextBox.Tag)
        If DownloadBatchID > 0 Then
            If sb.Length > 0 Then sb.Append(" AND ")
            sb.Append("DownloadBatchID = " + CStr(DownloadBatchID))
        End If

        'Esportato
        Select Case ExportedToolStripComboBox.SelectedIndex
            ' Index 1 keeps only exported rows, 2 only rows not exported; 0 or no selection adds
            ' nothing.
            Case 1
                If sb.Length > 0 Then sb.Append(" AND ")
                sb.Append("Exported = @Exported")
                QueryParameters.Add(DM.CreateParameter("@Exported", DbType.Boolean, True))
            Case 2
                If sb.Length > 0 Then sb.Append(" AND ")
                sb.Append("Exported = @Exported")
                QueryParameters.Add(DM.CreateParameter("@Exported", DbType.Boolean, False))
        End Select

        If sb.Length > 0 Then
            QueryWhere = "WHERE " + sb.ToString
        Else
            ' Stays "" when there are no conditions, which ExportToolStripButton_Click reads as an
            ' unfiltered list.
            QueryWhere = sb.ToString
        End If
    End Sub

    ''' <summary>
    ''' Maps the Source code to the label shown in the list; 2 and 4 share a label, and any unlisted
    ''' code, including the 255 fallback used by GetListViewItem, shows "?".
    ''' </summary>
    Private Function GetSourceName(ByVal SourceID As Integer) As String
        Select Case SourceID
            Case 1
                Return "Impronta"
            Case 3
                Return "Tastiera/RFID"
            Case 2, 4
                Return "RFID"
            Case 101
                Return "Wiegand"
            Case 254
                Return "Web"
            Case Else
                Return "?"
        End Select
    End Function

    ''' <summary>
    ''' Column order must match the ListView columns. Each value is read with a fallback, and
    ''' UserTableCode falls back to UserCode. The DataRow is kept in Tag for the export actions.
    ''' </summary>
    Private Function GetListViewItem(DR As DataRow) As ListViewItem
        If DR Is Nothing Then Return Nothing

        Dim LVI As New ListViewItem({
                                    CStr(DR.GetValue("DateTime", DateTime.MinValue)),
                                    DR.GetValue("UserTableCode", DR.GetValue("UserCode", "'''")),
                                    DR.GetValue("UserName", "NON TROVATO!"),
                                    CStr(DR.GetValue("FunctionKey", 255)),
                                    CStr(DR.GetValue("Workcode", 0)),
                                    DR.GetValue("DeviceName", "-"),
                                    GetSourceName(DR.GetValue("Source", 255)),
                                    GetBatchDescr(DR.GetValue("DownloadBatchID", 0), DR.GetValue("DownloadBatchDateTime", DateTime.MinValue), DR.GetValue("DownloadBatchIsAuto", True))
                                })
        ' The image is chosen from Source cast to AttendanceType; any value not listed gets image
        ' 5.
        Select Case CType(DR("Source"), AttendanceType)
            Case AttendanceType.Fingerprint
                LVI.ImageIndex = 1
            Case AttendanceType.Keyboard
                LVI.ImageIndex = 0
            Case AttendanceType.RFID, AttendanceType.RFID2
                LVI.ImageIndex = 2
            Case AttendanceType.RFIDWorktocco
                LVI.ImageIndex = 3
            Case AttendanceType.RFIDWeb
                LVI.ImageIndex = 4
            Case AttendanceType.Aura
                LVI.ImageIndex = 6
            Case Else
                LVI.ImageIndex = 5
        End Select
        ' Rows whose UserTableCode is null are white on red whatever their export state; rows with
        ' a code that are not yet exported get red text.
        If Not DR.IsNull("UserTableCode") Then
            If Not CBool(DR("Exported")) Then
                LVI.BackColor = SystemColors.Control
                LVI.ForeColor = Color.Red
            End If
        Else
            LVI.BackColor = Color.Red
            LVI.ForeColor = Color.White
        End If
        ' Read back by TimbsContextMenuStrip_Opening and ExportedSetUnsetToolStripMenuItem_Click
        ' for the Exported and ID columns.
        LVI.Tag = DR
        Return LVI
    End Function

    ''' <summary>
    ''' Serves the item from CacheItems when the index lies in the cached range, otherwise runs a
    ''' one-row query. Example: with 50 items cached from 100, index 149 is a cache hit and index
    ''' 150 runs GetQuery(150, 1).
    ''' </summary>
    Private Sub TimbsListView_RetrieveVirtualItem(sender As Object, e As RetrieveVirtualItemEventArgs) Handles TimbsListView.RetrieveVirtualItem
        Dim index As Integer = e.ItemIndex

        'Non conserva cache o richiesto indice fuori cache
        If CacheItems.Count = 0 OrElse
            index < 0 OrElse
            index < CacheItemsFirstIndex OrElse
            index > CacheItemsFirstIndex + CacheItems.Count - 1 Then
            '------------------------ Modalità con query singola
            Dim DR As DataRow = DM.GetDataRow(GetQuery(index, 1))
            e.Item = GetListViewItem(DR)
        Else
            '------------------------ Modalità con cache
            e.Item = CacheItems.Item(index - CacheItemsFirstIndex)
        End If
    End Sub
    ''' <summary>
    ''' Unless a refresh is pending, a requested range already inside the cache is left as is.
    ''' Otherwise the cache is refilled from StartIndex with EndIndex - StartIndex + 1 rows: start
    ''' 20 and end 39 give LIMIT 20, 20.
    ''' </summary>
    Private Sub TimbsListView_CacheVirtualItems(sender As Object, e As CacheVirtualItemsEventArgs) Handles TimbsListView.CacheVirtualItems

        If Not RefreshRequest Then
            'Verifica se alcuni degli elementi richiesti sono già in cache
            If CacheItems.Count > 0 AndAlso
                e.StartIndex >= CacheItemsFirstIndex AndAlso
                e.EndIndex <= CacheItemsFirstIndex + CacheItems.Count Then
                'Quelli richiesti sono tutti in cache, la lista rimane valida
                Exit Sub
            End If
        End If

        ' Set before loading; if the query fails the cache stays empty, so RetrieveVirtualItem
        ' falls back to single-row queries.
        CacheItemsFirstIndex = e.StartIndex
        Try
            'E' necessario ricaricare la cache in quanto è stato richiesto un ambito diverso
            CacheItems.Clear()
            For Each DR As DataRow In DM.GetDataTable(GetQuery(e.StartIndex, e.EndIndex - e.StartIndex + 1)).Rows
                CacheItems.Add(GetListViewItem(DR))
            Next
        Catch ex As Exception
            AddLog(EventType.Error, "Errore TimbsListView_CacheVirtualItems(e.StartIndex = " + e.StartIndex.ToString + ", e.EndIndex = " + e.EndIndex.ToString + ")", ex)
        Finally
            RefreshRequest = False
        End Try

    End Sub

    ''' <summary>
    ''' Reuses the current QueryWhere, so callers that changed filters must call SetQueryWhere
    ''' first. The new VirtualListSize and the Refresh make the ListView request items again, and
    ''' RefreshRequest forces those requests past the cache.
    ''' </summary>
    Public Sub RefreshTimbs()
        Try
            RefreshRequest = True
            TimbsListView.VirtualListSize = CInt(DM.ExecuteScalar(GetCountQuery, 0))
            TimbsListView.Refresh()
        Catch ex As Exception
            ElabEx(ex, "Errore caricamento timbrature in lista virtuale")
        End Try
    End Sub

    Private Sub TimbsListView_KeyDown(sender As Object, e As KeyEventArgs) Handles TimbsListView.KeyDown
        Select Case e.KeyCode
            Case Else
        End Select
    End Sub

#End Region

#Region "Parametri filtro"
    ''' <summary>
    ''' Single entry point for applying filters, used both by the timer and directly. The timer is
    ''' stopped first so a pending delayed tick does not run the same query again.
    ''' </summary>
    Private Sub FilterTimer_Tick(sender As Object, e As EventArgs) Handles FilterTimer.Tick

        'Ferma timer
        FilterTimer.Enabled = False

        'Controlli
        For Each c As ToolStripItem In MainToolStrip.Items
            ' Only exact ToolStripComboBox and ToolStripTextBox types are reset; editable ones go
            ' back to Window colour unless their Tag is "ERR", and read-only text boxes get
            ' Control colour.
            If c.GetType Is GetType(ToolStripComboBox) OrElse c.GetType Is GetType(ToolStripTextBox) Then
                If c.GetType IsNot GetType(ToolStripTextBox) OrElse Not CType(c, ToolStripTextBox).ReadOnly Then
                    'Tutte quelle che non sono di sola lettura
                    If c.Tag Is Nothing OrElse Not c.Tag.GetType Is GetType(String) OrElse CStr(c.Tag) <> "ERR" Then
                        'Non c'è un errore di validazione
                        c.BackColor = SystemColors.Window
                    End If
                Else
                    'Quella di sola lettura
                    c.BackColor = SystemColors.Control
                End If
                c.ForeColor = SystemColors.WindowText
            End If
        Next

        'Costruzione di query WHERE
        SetQueryWhere()

        'Refresh elenco e conteggio
        RefreshTimbs()

    End Sub

    ''' <summary>
    ''' Enter applies the filter at once instead of waiting for FilterTimer; Handled stops further
    ''' processing of the key.
    ''' </summary>
    Private Sub TextFilterFields_KeyDown(sender As Object, e As KeyEventArgs) Handles DateFromToolStripTextBox.KeyDown, DateToToolStripTextBox.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                e.Handled = True
                FilterTimer_Tick(sender, New EventArgs)
        End Select
    End Sub

    ''' <summary>
    ''' A valid or empty date clears the error Tag, turns yellow as pending, and restarts
    ''' FilterTimer; disabling then enabling restarts the countdown, so steady typing keeps
    ''' postponing the query. An invalid date is marked red with Tag "ERR", which FilterTimer_Tick
    ''' preserves; the timer is not restarted.
    ''' </summary>
    Private Sub DateFilterFields_TextChanged(sender As Object, e As EventArgs) Handles DateFromToolStripTextBox.TextChanged, DateToToolStripTextBox.TextChanged
        Dim TB As ToolStripTextBox = CType(sender, ToolStripTextBox)
        Dim value As DateTime

        If TB.Text.Trim = "" OrElse DateTime.TryParse(TB.Text, value) Then
            TB.Tag = Nothing
            TB.BackColor = Color.Yellow
            FilterTimer.Enabled = False
            FilterTimer.Enabled = True
        Else
            TB.BackColor = Color.Red
            TB.Tag = "ERR"
        End If
    End Sub
    ''' <summary>
    ''' Combo changes apply immediately, without the timer delay.
    ''' </summary>
    Private Sub ComboFilterFields_SelectedIndexChanged(sender As Object, e As EventArgs) Handles UserToolStripComboBox.SelectedIndexChanged, DeviceToolStripComboBox.SelectedIndexChanged, ExportedToolStripComboBox.SelectedIndexChanged
        FilterTimer_Tick(sender, New EventArgs)
    End Sub

    ''' <summary>
    ''' A selected ID of 0 clears the Tag so no batch filter applies, while its text is still shown.
    ''' The filter is reapplied even when the dialog is cancelled.
    ''' </summary>
    Private Sub BatchBrowseToolStripButton_Click(sender As Object, e As EventArgs) Handles BatchBrowseToolStripButton.Click

        Using BDD As New BatchDownloadDialog(True, My.Resources.Lang.AllMasculine)
            If BDD.ShowDialog(MainFrm) = DialogResult.OK Then
                BatchToolStripTextBox.Text = BDD.SelectedItem.Text
                If BDD.SelectedItem.ID = 0 Then
                    BatchToolStripTextBox.Tag = Nothing
                Else
                    BatchToolStripTextBox.Tag = CObj(BDD.SelectedItem.ID)
                End If
            End If
        End Using

        FilterTimer_Tick(sender, New EventArgs)

    End Sub

#End Region

#Region "Esportazione"
    ''' <summary>
    ''' ImpostaDaEsportareToolStripMenuItem is enabled when at least one selected row has Exported
    ''' true, and ImpostaDaNonEsportareToolStripMenuItem when at least one has it false. Above 200
    ''' selected rows both are enabled without scanning, since each Items(i) on the virtual list
    ''' goes through RetrieveVirtualItem.
    ''' </summary>
    Private Sub TimbsContextMenuStrip_Opening(sender As Object, e As CancelEventArgs) Handles TimbsContextMenuStrip.Opening
        'Determina quali opzioni relative all'esportazione abilitare
        Dim e1 As Boolean = False
        Dim e0 As Boolean = False
        Dim DR As DataRow
        Try
            If TimbsListView.SelectedIndices.Count <= 200 Then
                For Each i As Integer In TimbsListView.SelectedIndices
                    Dim LVI As ListViewItem = TimbsListView.Items.Item(i)
                    DR = CType(LVI.Tag, DataRow)
                    ' When this throws, ElabEx reports it and both menu items keep their previous
                    ' Enabled state.
                    If DR Is Nothing Then Throw New ApplicationException("Null datarow, index = " + CStr(i) + ", items = " + CStr(TimbsListView.VirtualListSize) + ", data/ora = """ + LVI.Text + """")
                    If CBool(DR("Exported")) Then
                        e1 = True
                    Else
                        e0 = True
                    End If
                Next
            Else
                'Troppi elementi, abilita tutto 
                e1 = True
                e0 = True
            End If

            ImpostaDaEsportareToolStripMenuItem.Enabled = e1
            ImpostaDaNonEsportareToolStripMenuItem.Enabled = e0
        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorRequestedOperation)
        End Try
    End Sub

    ''' <summary>
    ''' Both menu items share this handler, and the sender's Tag, converted with CBool, is the value
    ''' written. One parameterized UPDATE is reused for every row inside a single transaction,
    ''' followed by commit and refresh.
    ''' </summary>
    Private Sub ExportedSetUnsetToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImpostaDaEsportareToolStripMenuItem.Click, ImpostaDaNonEsportareToolStripMenuItem.Click

        Dim SW As New Stopwatch
        Dim lastProgress As Integer = 0
        Dim showWait As Boolean = False
        Dim i As Integer = 0
        Dim R As DataRow

        Try
            AddLog(EventType.Info, "Impostazione stato esportata = " + CStr(CBool(CType(sender, ToolStripMenuItem).Tag)) + " per " + CStr(TimbsListView.SelectedIndices.Count) + " timbrature selezionate...")

            Using wd As New WaitDialog(MainFrm)

                wd.Title = My.Resources.Lang.SettingPunches
                wd.Status = My.Resources.Lang.SettingPunches_InitialStatus
                wd.ProgressMin = 0
                wd.ProgressMax = TimbsListView.SelectedIndices.Count

                ' The wait dialog, progress updates and cancel check apply only above 100 selected
                ' rows, so smaller updates cannot be cancelled.
                If TimbsListView.SelectedIndices.Count > 100 Then
                    wd.Show()
                    showWait = True
                End If

                SW.Start()

                'Aggiornamento stato
                Dim cmd As IDbCommand = DM.CreateCommand("UPDATE Timbs SET Exported = @Exported WHERE ID = @ID",
                                                         DM.CreateParameter("@Exported", DbType.Boolean, Nothing), DM.CreateParameter("@ID", DbType.Int32, Nothing))
                DataMaster.SetParameter(cmd, "@Exported", CBool(CType(sender, ToolStripMenuItem).Tag))

                'Transazione e aggiornamento
                DM.CreateTransaction()

                ' Rows read before any update: under an "exported" filter each update shifts the list's rows.
                For Each R In TimbsListView.SelectedIndices.Cast(Of Integer).Select(Function(ir) CType(TimbsListView.Items.Item(ir).Tag, DataRow)).ToList()
                    DataMaster.SetParameter(cmd, "@ID", CType(R("ID"), Integer))
                    DM.Execute(cmd)
                    i += 1
                    ' Progress is updated at most about every 50 ms: with lastProgress 0 the first
                    ' update comes after more than 50 ms, say at 51, and the next only after more
                    ' than 101. DoEvents lets the Cancel click be processed before wd.Cancelled is
                    ' read.
                    If showWait AndAlso SW.ElapsedMilliseconds > (lastProgress + 50) Then
                        wd.Progress = i
                        wd.Status = String.Format(My.Resources.Lang.SettingPunches_StatusFormat, i, TimbsListView.SelectedIndices.Count)
                        Application.DoEvents()
                        If wd.Cancelled Then Throw New OperationCanceledException(My.Resources.Lang.CancelledOperationByUser)
                        lastProgress = CInt(SW.ElapsedMilliseconds)
                    End If
                Next

                wd.Status = My.Resources.Lang.ApplyingInProgress
                wd.ProgressEnd()

                Application.DoEvents()
                ' Commits only after every row is updated; any exception in the loop leads to a
                ' rollback in the Catch blocks instead.
                DM.CommitTransaction()

                RefreshTimbs()

            End Using

            AddLog(EventType.Info, "completato")

        Catch ex As OperationCanceledException
            ' Cancelling rolls back every update already made in this run, and wd has already been
            ' disposed by the Using block.
            DM.RollBackTransaction()
            AddLog(EventType.Info, "Operazione annullata dall'utente")
        Catch ex As Exception
            DM.RollBackTransaction()
            ElabEx(ex, My.Resources.Lang.ErrorSettingPunchesStatus)
        End Try

    End Sub

    Private Sub ExportToolStripButton_Click(sender As Object, e As EventArgs) Handles ExportToolStripButton.Click
        Try
            ' Without any filter the export runs straight away; with any filter active the user
            ' must confirm first.
            If (QueryWhere Is Nothing OrElse QueryWhere.Length <= 0) OrElse (MessageBox.Show(My.Resources.Lang.PunchesExportConfirm_Text,
                                                                                             My.Resources.Lang.PunchesExportConfirm_Title,
                                                                                             MessageBoxButtons.OKCancel,
                                                                                             MessageBoxIcon.Question,
                                                                                             MessageBoxDefaultButton.Button1) = DialogResult.OK) Then

                Functions.WriteExportFiles()
                RefreshTimbs()
            End If
        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorExportingPunches)
        Finally
            ' The connection is closed whether the export succeeded or not.
            DM.CloseConnection()
        End Try
    End Sub

    Private Sub SelezionaTuttoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelezionaTuttoToolStripMenuItem.Click
        Try
            ' Selection of every item in the virtual list is delegated to VirtualListBox; any
            ' error is reported through ElabEx.
            VirtualListBox.SelectAllItems(TimbsListView)
        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorSelectingAllPunches)
        End Try
    End Sub

    Private Sub DeselezionaTuttoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeselezionaTuttoToolStripMenuItem.Click
        Try
            ' Clears the whole selection through the same helper.
            VirtualListBox.DeselectAllItems(TimbsListView)
        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorDeselectingAllPunches)
        End Try
    End Sub
#End Region

    Private Sub CSVExportToolStripButton_Click(sender As Object, e As EventArgs) Handles ExcelExportToolStripButton.Click
        ' Exports the list's contents through Export.Std, with a sheet title built from the
        ' software name.
        Export.Std(TimbsListView, Me.ParentForm, My.Resources.Lang.PunchesExportDialog_Title, String.Format(My.Resources.Lang.PunchesSpreadsheet_TitleFormat, Custom.SoftwareName))
    End Sub

    Private Sub TimbsReassocToolStripButton_Click(sender As Object, e As EventArgs) Handles TimbsReassocToolStripButton.Click
        Try
            Using TRD As New TimbsReassocDialog
                TRD.ShowDialog(Me.ParentForm)
                ' The list is refreshed after the dialog closes, whatever its result.
                RefreshTimbs()
            End Using
        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorAssocOrphanTimbs)
        End Try
    End Sub
End Class
