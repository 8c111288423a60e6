' Shows one day's punches for one user as a row of time pickers, lets the user edit, add, remove
' or restore them, and keeps the worked total beside them. SetData supplies the month's punch
' list, and the day's punches are read from it with GetByDay. ControlsRefresh rebuilds the pickers
' from that day list. Each picker carries its punch in Tag, and the value, focus and context menu
' handlers read it from there. Edits go to the database through DB or SaveToDB, and each stored
' change raises Changed. SuspendAutoRefresh and ResumeAutoRefresh bracket batches of property
' changes so the row is rebuilt only once.
Imports ZENMEFEN.Base
Imports ZENMEFEN.ZLib

Public Class DayTimbsEditControl

#Region "Private Properties"
    Private pDayDate As Date
    Private pUserID As Integer
    Private pTermID As Integer
    Private pIsFirst As Boolean = False
    Private pAutoRefresh As Boolean = True
    ''' <summary>
    ''' Whole month of punches for the user; every day list is a GetByDay filter of it, and
    ''' additions and removals are made here before the day list is reloaded.
    ''' </summary>
    Private WithEvents pMonthTimbs As TimbEditResultInfoList
    ''' <summary>
    ''' Punches of DayDate taken from pMonthTimbs; it stays Nothing until SetData runs, and it is
    ''' reassigned only by SetData, RemoveTimbControl and AddTimbButton_Click.
    ''' </summary>
    Private WithEvents pDayTimbs As IEnumerable(Of TimbEditResultInfo)
    ''' <summary>
    ''' Rightmost picker added so far; AddTimbControl places the next picker after it, and
    ''' ClearTimbControls resets it so a rebuilt row starts again next to the date label.
    ''' </summary>
    Private pLastTimbControl As Control = Nothing
#End Region

#Region "Events"
    Event Changed(ByVal sender As Object, ByVal e As EventArgs)
#End Region

#Region "Variables"
    Private Tooltip As ToolTip
    ''' <summary>
    ''' Picker that opened the context menu, stored at Opening so the terminal submenu handler can
    ''' still find its punch when an item is clicked.
    ''' </summary>
    Private TimbContextMenuSourceControl As DateTimePicker = Nothing
#End Region

    Sub New(ByVal DayDate As Date, ByVal IsFirst As Boolean, ByVal Tooltip As ToolTip)
        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Istruzioni aggiunte dopo la chiamata a InitializeComponent()
        Me.Tooltip = Tooltip
        SetTooltips()

        ' Refresh is held off while both properties are set, and ResumeAutoRefresh then calls
        ' ControlsRefresh, which calls SetTooltips again so the button tooltips show the date
        ' assigned here.
        SuspendAutoRefresh()
        Try
            Me.DayDate = DayDate
            Me.IsFirst = IsFirst
        Finally
            ResumeAutoRefresh()
        End Try
    End Sub
    ''' <summary>
    ''' Sets the tooltips of the fixed buttons and label for DayDate, then one tooltip per control
    ''' passed in: original punches show their recorded time plus work order and function key when
    ''' above zero, manual punches show their rounded time.
    ''' </summary>
    Private Sub SetTooltips(ParamArray TimbControls() As Control)
        Me.Tooltip.SetToolTip(AddTimbButton, String.Format("Aggiungi una timbratura nel giorno {0:dd/MM/yyyy}", DayDate))
        Me.Tooltip.SetToolTip(RipristinaGiornoTimbButton, String.Format("Ripristina timbrature originali del giorno {0:dd/MM/yyyy}", DayDate))
        Me.Tooltip.SetToolTip(TotHoursLabel, String.Format("Quantità di ore lavorate nel giorno {0:dd/MM/yyyy}, calcolate con l'arrotondamento specificato sotto", DayDate))
        ' Only exact DateTimePicker types get punch tooltips; any other control passed in gets the
        ' generic edit hint.
        For Each Ctrl In TimbControls
            If Ctrl.GetType Is GetType(DateTimePicker) Then
                Dim Timb As TimbEditResultInfo = Ctrl.Tag
                If Timb.IsOriginal Then
                    With Timb.OrigTimb
                        Dim ToolTipText As String = "Timbratura originale: " & .DateTime.ToString("HH:mm")
                        If .WorkCode > 0 Then
                            ToolTipText &= Chr(13) & Chr(10) & "Ordine di lavoro: " & .WorkCode
                        End If
                        If .FunctionKey > 0 Then
                            ToolTipText &= Chr(13) & Chr(10) & "Funzione: " & .FunctionKey
                        End If
                        Tooltip.SetToolTip(Ctrl, ToolTipText)
                    End With
                Else
                    Me.Tooltip.SetToolTip(Ctrl, String.Format("Timbratura manuale: {0:HH:mm}",
                                                              Timb.ArrotDateTime))
                End If
            Else
                Me.Tooltip.SetToolTip(Ctrl, String.Format("Timbratura del giorno {0:dd/MM/yyyy}. " &
                               "E' possibile modificarla semplicemente scrivendo nella " &
                               "casella o eliminarla premendo il tasto destro del mouse",
                               DayDate))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Restituisce o imposta il numero ID dell'utente legato al controllo
    ''' </summary>
    Public Property UserID() As Integer
        Get
            Return pUserID
        End Get
        Set(ByVal value As Integer)
            pUserID = value
        End Set
    End Property
    ''' <summary>
    ''' Restituisce il tempo totale lavorato nella giornata
    ''' dalle timbrature visualizzate
    ''' </summary>
    Public ReadOnly Property TotalTime() As TimeSpan
        Get
            ' Pairs the non-deleted punches in order as in and out and adds up out minus in.
            ' Example: 08:00, 12:00, 13:00, 17:30 gives 4:00 plus 4:30, so 8:30. With an odd count
            ' the last in has no out and adds nothing; with no data the result is zero.
            Dim Start As Date
            Dim Res As New TimeSpan(0)
            Dim IsStart As Boolean = True
            If Not pDayTimbs Is Nothing Then
                For I = 0 To pDayTimbs.Count - 1
                    If Not pDayTimbs(I).IsDeleted Then
                        If IsStart Then
                            Start = pDayTimbs(I).ResultDateTime(False)
                        Else
                            Res = Res.Add(pDayTimbs(I).ResultDateTime(False).Subtract(Start))
                        End If
                        IsStart = Not IsStart
                    End If
                Next
            End If
            Return Res
        End Get
    End Property
    ''' <summary>
    ''' Builds the set terminal submenu from the active devices, each item holding its terminal in
    ''' Tag for SetTermToolStripMenuItem_Click.
    ''' </summary>
    Private Sub DayTimbsEditControl_Load(sender As Object, e As EventArgs) Handles Me.Load
        For Each Term In Terms.Devices
            If DirectCast(Term, ZTerm).Info.Active Then
                Dim MI As New ToolStripMenuItem(Term.StandardName, Nothing, AddressOf SetTermToolStripMenuItem_Click)
                MI.Tag = Term
                ImpostaTerminaleToolStripMenuItem.DropDownItems.Add(MI)
            End If
        Next
    End Sub
    Sub UIInit()
        UI.RegisterControl(RipristinaGiornoTimbButton, My.Resources.Undo32)
        UI.RegisterControl(AddTimbButton, My.Resources.Add32)
    End Sub
    ''' <summary>
    ''' Called from the Disposed handler, so the two buttons are unregistered from UI when the
    ''' control goes away.
    ''' </summary>
    Sub UIDeinit()
        UI.UnregisterControl(RipristinaGiornoTimbButton)
        UI.UnregisterControl(AddTimbButton)
    End Sub
    Private Sub DayTimbsEditControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Static, so the pen is created once for this control and reused on every paint.
        Static SepPen As New Pen(SystemColors.ControlDarkDark, 3)
        ' The back colour depends on the weekday and on an odd punch count, so the whole surface
        ' is cleared on each paint.
        e.Graphics.Clear(DayBackColor)
        ' Every row but the first gets a 3 pixel separator along its top edge; its centre is at y
        ' = 3 \ 2 = 1.
        If Not pIsFirst Then e.Graphics.DrawLine(SepPen, 0, SepPen.Width \ 2, Me.Width, SepPen.Width \ 2)
    End Sub
    Private Sub ClearTimbControls()
        ' Pickers are collected first because removing from Me.Controls while enumerating it would
        ' break the loop.
        Dim TimbControls As New List(Of Control)
        For Each Ctrl As Control In Me.Controls
            If Ctrl.GetType Is GetType(DateTimePicker) Then
                TimbControls.Add(Ctrl)
            End If
        Next
        For Each Ctrl In TimbControls
            If Ctrl.GetType Is GetType(DateTimePicker) Then
                ' Handlers are detached before disposal so a disposed picker no longer reaches
                ' ValueChanged or LostFocus.
                OnTimbControlRemoveHandlers(Ctrl)
            End If
            Me.Controls.Remove(Ctrl)
            Ctrl.Dispose()
        Next
        pLastTimbControl = Nothing
    End Sub
    Private Sub CreateTimbControls()
        If Not pDayTimbs Is Nothing Then
            For Each Timb In pDayTimbs
                If Not Timb.IsDeleted Then
                    ' Deleted punches get no picker, so the row shows only punches that still
                    ' count.
                    AddTimbControl((Timb))
                End If
            Next
        End If
    End Sub
    Private Function AddTimbControl(ByVal Timb As TimbEditResultInfo) As DateTimePicker
        ' Example: label at Left 10 with width 70 puts the first picker at 85; with an 80 pixel
        ' picker at scale 1 the next one goes at 85 + 80 + 5 = 170.
        Dim Left As Integer = DayDateLabel.Left + DayDateLabel.Width + 5
        If Not pLastTimbControl Is Nothing Then
            Left = pLastTimbControl.Left + pLastTimbControl.Width + 5
        End If
        Dim TimbCtrl As New DateTimePicker() With {
            .Format = DateTimePickerFormat.Custom,
            .CustomFormat = "HH.mm",
            .ShowUpDown = True,
            .Location = New Point(Left, DayDateLabel.Top - 2),
            .Size = New Size(80 * UI.GetScaleFactor(Me.FindForm), _
                             (Me.Height * UI.GetScaleFactor(Me.FindForm)) - 4),
            .ContextMenuStrip = TimbContextMenu,
            .Value = Timb.ResultDateTime(False),
            .Tag = Timb
        }
        TimbCtrl.Font = Me.Font
        ' Underline marks original punches that carry a work order; bold, set below, marks punches
        ' that are not original.
        If Timb.IsOriginal AndAlso Timb.OrigTimb.WorkCode > 0 Then
            TimbCtrl.Font = New Font(TimbCtrl.Font, FontStyle.Underline) 'Le timbrature originali con codice ordine le segnalo sottolineate
        End If
        If Not Timb.IsOriginal Then
            OnTimbControlIsChanged(TimbCtrl)
        End If
        ' Handlers are attached after Value was set in the initializer, so building the picker
        ' raises no ValueChanged and stores nothing.
        OnTimbControlAddHandlers(TimbCtrl)
        Me.Controls.Add(TimbCtrl)
        pLastTimbControl = TimbCtrl
        Return TimbCtrl
    End Function
    Private Sub OnTimbControlIsChanged(ByVal Ctrl As DateTimePicker)
        Ctrl.Font = New Font(Ctrl.Font, FontStyle.Bold)
    End Sub
    ''' <summary>
    ''' Handles three cases by the punch's records: an existing edit on an original is turned into a
    ''' delete edit and written back; an edit with no original is dropped from the database and from
    ''' the month list; an untouched original gets a new delete edit inserted. In every case the day
    ''' list is reloaded and the row rebuilt, even after an error.
    ''' </summary>
    Private Sub RemoveTimbControl(ByVal Ctrl As DateTimePicker)
        Dim Timb As TimbEditResultInfo = Ctrl.Tag
        Try
            ' An edit still flagged ToInsert has no database row yet, so this branch needs one
            ' that already exists.
            If Not Timb.EditTimb Is Nothing AndAlso _
                Timb.EditTimb.RecordState <> TimbEditRecordStateEnum.ToInsert AndAlso _
                Not Timb.OrigTimb Is Nothing Then
                'Elimino la timbratura originale inserendo un "blocco" di cancellazione
                Timb.EditTimb.Operation = TimbEditOperation.Delete
                Timb.EditTimb.OriginalID = Timb.OrigTimbID
                DB.EditTimbEdit(Timb.EditTimb.ID, Timb.EditTimb.OriginalID, TimbEditOperation.Delete, Timb.EditTimb.DateTime, Timb.EditTimb.UserID, Timb.EditTimb.FunctionKey, Timb.EditTimb.EditDateTime, 0)
                Timb.EditTimb.RecordState = TimbEditRecordStateEnum.Unchanged
            ElseIf Not Timb.EditTimb Is Nothing AndAlso Timb.OrigTimb Is Nothing Then
                'Timbratura da eliminare modificata, cancello la modifica
                If Timb.EditTimb.RecordState <> TimbEditRecordStateEnum.ToInsert Then
                    DB.DeleteTimbEdit(Timb.EditTimb.ID)
                End If
                ' A manual punch has nothing to restore, so it leaves the month list entirely
                ' instead of being marked deleted.
                pMonthTimbs.Remove(Timb)
            ElseIf Timb.EditTimb Is Nothing AndAlso Not Timb.OrigTimb Is Nothing Then
                'Una timbratura originale viene eliminata dall'utente, la segno come tale
                Timb.EditTimb = New TimbEditInfo(Timb.OrigTimb, TimbEditOperation.Delete)
                Timb.EditTimb.ID = DB.InsertTimbEdit(Timb.OrigTimbID, TimbEditOperation.Delete, _
                                      Timb.OrigTimb.DateTime, Timb.OrigTimb.UserID, _
                                      Timb.OrigTimb.FunctionKey, Timb.EditDateTime, 0)
            End If
            RaiseEvent Changed(Me, New EventArgs)
        Catch ex As Exception
            ElabEx(ex, "Errore cancellazione timbratura")
        Finally
            ' Runs in Finally so the row always matches the month list, including when the
            ' database call failed.
            pDayTimbs = pMonthTimbs.GetByDay(DayDate)
            ControlsRefresh()
        End Try
    End Sub
    Private Sub OnTimbControlAddHandlers(ByVal Ctrl As DateTimePicker)
        AddHandler Ctrl.ValueChanged, AddressOf TimbControl_ValueChanged
        AddHandler Ctrl.LostFocus, AddressOf TimbControl_LostFocus
    End Sub
    Private Sub OnTimbControlRemoveHandlers(ByVal Ctrl As DateTimePicker)
        RemoveHandler Ctrl.ValueChanged, AddressOf TimbControl_ValueChanged
        RemoveHandler Ctrl.LostFocus, AddressOf TimbControl_LostFocus
    End Sub
    ''' <summary>
    ''' Runs on every spin or keystroke; the picker value is compared at minute precision with the
    ''' other punches of the day, and only a value with no clash is stored in the punch.
    ''' </summary>
    Public Sub TimbControl_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim Ctrl As DateTimePicker = sender
        Dim Timb As TimbEditResultInfo = Ctrl.Tag
        Dim CtrlTimb As New DateTime(Ctrl.Value.Year, Ctrl.Value.Month, Ctrl.Value.Day, _
                                     Ctrl.Value.Hour, Ctrl.Value.Minute, 0)
        ' A clash with any edit not marked ToDelete, or with another original punch that has no
        ' edit, strikes the picker through and returns before
        ' SetDateTime. The value is therefore not stored, and LostFocus uses the strikeout to
        ' refuse the save.
        For Each DayTimb In pDayTimbs
            If (Not DayTimb.EditTimb Is Nothing AndAlso _
               DayTimb.EditTimb.RecordState <> TimbEditRecordStateEnum.ToDelete AndAlso _
               DayTimb.EditTimb.DateTime = CtrlTimb) OrElse _
               (DayTimb IsNot Timb AndAlso DayTimb.EditTimb Is Nothing AndAlso _
               Not DayTimb.OrigTimb Is Nothing AndAlso _
               New DateTime(DayTimb.OrigTimb.DateTime.Ticks - DayTimb.OrigTimb.DateTime.Ticks Mod TimeSpan.TicksPerMinute) = CtrlTimb) Then
                '.... andrebbe a parare nella stessa data di timbrature edit già presenti
                '(perchè non posso avere due timbrature uguali)
                Ctrl.Font = New Font(Ctrl.Font, FontStyle.Bold Or FontStyle.Strikeout)
                Exit Sub
            End If
        Next
        ' The value no longer clashes, so a strikeout left by an earlier duplicate is replaced by
        ' plain bold before the value is stored.
        If Ctrl.Font.Strikeout Then
            'Stavo elaborando tipo un orario "duplicato" (e quindi sbarrato)
            'ripristino la visualizzazione del testo normale (grassetto)
            'la Raiseeditchanged mi farà ricaricare tutto il controllo e
            'rivisualizzare le timbrature CON relativo orario originale
            Ctrl.Font = New Font(Ctrl.Font, FontStyle.Bold)
        End If
        Timb.SetDateTime(Ctrl.Value)
        ' During a suspended refresh the total is not recalculated on each change.
        If pAutoRefresh Then
            RefreshTotalTime()
        End If
        OnTimbControlIsChanged(Ctrl)
    End Sub
    ''' <summary>
    ''' Saves the punch's edit when focus leaves and its record state is not Unchanged; a
    ''' struck-through picker shows a warning and is left unsaved.
    ''' </summary>
    Public Sub TimbControl_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
        Dim Ctrl As DateTimePicker = sender
        Dim Timb As TimbEditResultInfo = Ctrl.Tag
        If Not Timb.EditTimb Is Nothing AndAlso _
          Timb.EditTimb.RecordState <> TimbEditRecordStateEnum.Unchanged Then
            If Ctrl.Font.Strikeout Then
                MessageBox.Show("Non è possibile impostare più di una timbratura con orario uguale nella giornata. L'ultima modifica non sarà salvata se non viene modificato l'orario.", "Orario duplicato", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                Timb.EditTimb.SaveToDB()
                RaiseEvent Changed(Me, New EventArgs)
                ' The rebuild disposes every picker, including the one losing focus, and creates
                ' new ones from the updated day list.
                ControlsRefresh() 'Rinfresco perchè mi vengono impostate alcune cose necessarie del controllo
            End If
        End If
    End Sub

    Public Function GetTimbControls() As DateTimePicker()
        Dim TimbControls As New List(Of DateTimePicker)
        For Each Ctrl In Me.Controls
            ' Matches the exact type, the same test ClearTimbControls uses to find the pickers.
            If Ctrl.GetType Is GetType(DateTimePicker) Then
                TimbControls.Add(Ctrl)
            End If
        Next
        Return TimbControls.ToArray
    End Function
    ''' <summary>
    ''' Fa il refresh del contenuto del controllo (e delle timbrature che visualizza) se AutoRefresh è attivato
    ''' Non necessita di Sub/Function "SuspendAutoRefresh/ResumeAutoRefresh" perchè interno
    ''' </summary>
    Public Sub ControlsRefresh()
        WeekDayLabel.Text = pDayDate.ToString("dddd")
        DayDateLabel.Text = pDayDate.ToString("dd/MM/yyyy")
        ClearTimbControls()
        CreateTimbControls()
        RefreshTotalTime()
        SetTooltips(GetTimbControls)
    End Sub
    Public Sub SuspendAutoRefresh()
        pAutoRefresh = False
    End Sub
    Public Sub ResumeAutoRefresh(Optional ByVal DoRefresh As Boolean = True)
        pAutoRefresh = True
        If DoRefresh Then
            ControlsRefresh()
            Me.Refresh()
            RefreshTotalTime()
        End If
    End Sub

    ''' <summary>
    ''' Setting the date only updates the labels and repaints; the punches shown change only when
    ''' SetData or another reload reads the day list again.
    ''' </summary>
    Public Property DayDate() As Date
        Get
            Return pDayDate
        End Get
        Set(ByVal value As Date)
            pDayDate = value
            ' While refresh is suspended the labels are left alone; ControlsRefresh in
            ' ResumeAutoRefresh writes them.
            If pAutoRefresh Then
                WeekDayLabel.Text = pDayDate.ToString("dddd")
                DayDateLabel.Text = pDayDate.ToString("dd/MM/yyyy")
                Me.Refresh()
            End If
        End Set
    End Property
    Public ReadOnly Property DayBackColor() As Color
        Get
            Static Col1 As Color = Drawing2.Colors.Mix(SystemColors.Control, Color.Cyan, 0.2)
            Static Col2 As Color = Drawing2.Colors.Mix(SystemColors.Control, Color.Cyan, 0.2)
            Static Col3 As Color = Drawing2.Colors.Mix(SystemColors.Control, Color.Red, 0.5)
            ' Me(True) is DayTimbsCount with only non-deleted punches, so a day with an odd count,
            ' such as an in with no out, is tinted red; even days are tinted cyan on weekends and
            ' left plain otherwise.
            If Me(True) Mod 2 = 0 Then
                Select Case pDayDate.DayOfWeek
                    Case DayOfWeek.Saturday : Return Col1
                    Case DayOfWeek.Sunday : Return Col2
                    Case Else : Return SystemColors.Control
                End Select
            Else
                Return Col3
            End If
        End Get
    End Property
    Public Property IsFirst() As Boolean
        Get
            Return pIsFirst
        End Get
        Set(ByVal value As Boolean)
            pIsFirst = value
        End Set
    End Property
    ''' <summary>
    ''' Restituisce il numero di timbrature della giornata specificata
    ''' </summary>
    Default Public ReadOnly Property DayTimbsCount( _
           ByVal ReturnOnlyNotDeletedTimbs As Boolean) As Integer
        Get
            ' Counting only non-deleted punches gives 0 before SetData, when pDayTimbs is still
            ' Nothing.
            If ReturnOnlyNotDeletedTimbs Then
                Dim Count As Integer = 0
                If pDayTimbs Is Nothing Then
                    Return 0
                Else
                    For Each Timb In pDayTimbs
                        If Not Timb.IsDeleted Then Count += 1
                    Next
                    Return Count
                End If
            Else
                Return pDayTimbs.Count
            End If
        End Get
    End Property
    ''' <summary>
    ''' Restituisce la lista delle timbrature della giornata specificata
    ''' </summary>
    Public ReadOnly Property DayTimbsList( _
           Optional ByVal ReturnOnlyNotDeletedTimbs As Boolean = False) As TimbEditResultInfoList
        Get
            ' Returns a new list of the non-deleted punches, while False hands back the day list
            ' itself.
            If ReturnOnlyNotDeletedTimbs Then
                Dim Count As New TimbEditResultInfoList
                For Each Timb In pDayTimbs
                    If Not Timb.IsDeleted Then Count.Add(Timb)
                Next
                Return Count
            Else
                Return pDayTimbs
            End If
        End Get
    End Property
    Public Sub SetData(ByVal MonthTimbs As TimbEditResultInfoList, _
                       ByVal UserID As Integer, _
                       ByVal TermID As Integer)
        pMonthTimbs = MonthTimbs
        pDayTimbs = pMonthTimbs.GetByDay(DayDate)
        ' Refresh happens before UserID and TermID are stored; ControlsRefresh does not read
        ' either of them.
        If pAutoRefresh Then ControlsRefresh()
        pUserID = UserID
        pTermID = TermID
    End Sub
    Private Sub RefreshTotalTime()
        TotHoursLabel.Text = TimeSpanFormat(TotalTime, 0, TimeSpanPart.Hours, TimeSpanPart.Minutes)
    End Sub
    Private Sub EliminaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EliminaToolStripMenuItem.Click
        Try
            ' The clicked menu belongs to the picker that opened it, and its Tag supplies the
            ' punch to remove.
            Dim Ctrl = TimbContextMenu.SourceControl
            RemoveTimbControl(Ctrl)
        Catch ex As Exception
            ElabEx(ex, "Errore cancellazione timbratura")
        End Try
    End Sub

    ''' <summary>
    ''' Asks for a time, refuses it if the month list already holds a punch of this user at that
    ''' time, then inserts a manual Change edit with no original in the database, adds it to the
    ''' month list and rebuilds the row.
    ''' </summary>
    Private Sub AddTimbButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddTimbButton.Click
        Dim FrmAddTimb As New AddTimbDialog(DayDate)
        Try
            If FrmAddTimb.ShowDialog(Me.ParentForm) = Windows.Forms.DialogResult.OK Then
                If Not pMonthTimbs.GetByDateUserID(FrmAddTimb.SelectedTime, pUserID) Is Nothing Then
                    MessageBox.Show("Esiste già una timbratura nello stesso giorno/dipendente con stesso orario. Operazione annullata.", "Timbratura duplicata", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                Dim Timb As New TimbEditInfo(TimbEditOperation.Change, _
                                             0, FrmAddTimb.SelectedTime, pUserID, 0, _
                                             Now, pTermID)
                Timb.ID = DB.InsertTimbEdit(0, TimbEditOperation.Change, Timb.DateTime, _
                                                  Timb.UserID, Timb.FunctionKey, Timb.EditDateTime, Timb.TermID)
                pMonthTimbs.Add(New TimbEditResultInfo(Timb))
                ' Marking it Unchanged after the insert keeps LostFocus from saving the same
                ' record again.
                Timb.RecordState = TimbEditRecordStateEnum.Unchanged
                RaiseEvent Changed(Me, New EventArgs)
                pDayTimbs = pMonthTimbs.GetByDay(DayDate)
                ControlsRefresh()
            End If
        Catch ex As Exception
            ElabEx(ex, "Errore aggiunta timbratura")
        Finally
            FrmAddTimb.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Restoring the original is offered only when the punch has both an edit and an original;
    ''' setting a terminal only when the edit has OriginalID 0, which is how manual punches are
    ''' inserted. The terminal now assigned is shown checked.
    ''' </summary>
    Private Sub TimbContextMenu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TimbContextMenu.Opening
        TimbContextMenuSourceControl = TimbContextMenu.SourceControl
        Dim TimbInfo As TimbEditResultInfo = TimbContextMenuSourceControl.Tag
        RipristinaOriginaleToolStripMenuItem.Visible = Not TimbInfo.EditTimb Is Nothing AndAlso _
                                                       Not TimbInfo.OrigTimb Is Nothing
        Dim CanSetTerm As Boolean = Not TimbInfo.EditTimb Is Nothing AndAlso _
                                    TimbInfo.EditTimb.OriginalID = 0
        ImpostaTerminaleToolStripMenuItem.Visible = CanSetTerm
        If CanSetTerm Then
            For Each MI As ToolStripMenuItem In ImpostaTerminaleToolStripMenuItem.DropDownItems
                Dim Term As ZTerm = MI.Tag
                MI.Checked = Term.Info.ID = TimbInfo.EditTimb.TermID
            Next
        End If
    End Sub
    Private Sub SetTermToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Without a picker captured at menu opening there is no punch to update.
            If TimbContextMenuSourceControl Is Nothing Then Exit Sub
            Dim Term As ZTerm = CType(sender, ToolStripMenuItem).Tag
            Dim TimbInfo As TimbEditResultInfo = TimbContextMenuSourceControl.Tag
            ' The inner handler reports save errors; the outer one reports anything else, and
            ' Finally closes the DM connection either way.
            Try
                TimbInfo.EditTimb.TermID = Term.Info.ID
                TimbInfo.EditTimb.SaveToDB()
                RaiseEvent Changed(Me, New EventArgs)
            Catch ex As Exception
                ElabEx(ex, "Errore impostazione terminale alla timbratura manuale")
            End Try
        Catch ex As Exception
            ElabEx(ex, "Errore non previsto impostazione terminale alla timbratura manuale")
        Finally
            DM.CloseConnection()
        End Try
    End Sub
    Private Sub RipristinaOriginaleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RipristinaOriginaleToolStripMenuItem.Click
        Dim TimbInfo As TimbEditResultInfo = TimbContextMenu.SourceControl.Tag
        Try
            ' Removing the edit record makes the original punch the one that counts again; the row
            ' is not rebuilt here.
            DB.DeleteTimbEdit(TimbInfo.EditTimb.ID)
            TimbInfo.EditTimb = Nothing
            RaiseEvent Changed(Me, New EventArgs)
        Catch ex As Exception
            ElabEx(ex, "Errore ripristino timbratura originale")
        Finally
            DM.CloseConnection()
        End Try
    End Sub

    ''' <summary>
    ''' After confirmation deletes every edit of this user in the day range, then brings the
    ''' in-memory lists in line: originals lose their edit and manual punches leave the month list.
    ''' </summary>
    Private Sub RipristinaGiornoTimbButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RipristinaGiornoTimbButton.Click
        Dim TimbDelList As New TimbEditResultInfoList
        If MessageBox.Show(String.Format("Ripristinare lo stato originale della giornata annullando le eventuali timbrature modificate/aggiunte/rimosse di {0:dddd dd/MM/yyyy}?", Me.DayDate), "Ripristino giornata", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.OK Then
            Try
                ' Removes all edits of this user from DayDate up to the next day, for example
                ' 20/03 to 21/03, both at the virtual midnight as the day's punches are shown.
                DB.DeleteTimbEditByUserDateInterval(Me.UserID, Me.DayDate + Config.VirtualMidnightTime, Me.DayDate.AddDays(1) + Config.VirtualMidnightTime)
                For Each Timb In pDayTimbs
                    If Not Timb.EditTimb Is Nothing Then
                        If Not Timb.OrigTimb Is Nothing Then
                            Timb.EditTimb = Nothing
                        Else
                            ' Manual punches are removed after the loop, so the month list is not
                            ' changed while the day's punches are being enumerated.
                            TimbDelList.Add(Timb)
                        End If
                    End If
                Next
                For Each Timb In TimbDelList
                    pMonthTimbs.Remove(Timb)
                Next
                RaiseEvent Changed(Me, New EventArgs)
            Catch ex As Exception
                ElabEx(ex, "Errore ripristino giornata")
            End Try
        End If
    End Sub

    Private Sub AggiungiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AggiungiToolStripMenuItem.Click
        ' Same dialog and checks as the button, so both routes behave the same.
        AddTimbButton.PerformClick()
    End Sub

    Private Sub RipristinaGiornataToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RipristinaGiornataToolStripMenuItem.Click
        RipristinaGiornoTimbButton.PerformClick()
    End Sub

    Private Sub DayTimbsEditControl_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        UIDeinit()
    End Sub
End Class
