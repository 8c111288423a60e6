Imports ZENMEFEN.ZLib
Imports ZENMEFEN.WinForms.ZLib
Imports ZENMEFEN.Data
Imports System.Text
Imports System.ComponentModel

''' <summary>
''' Panel for the work-code list. Each ListViewItem's Tag holds its DBWorkCodeInfo, and the handlers
''' read codes from the Tag, not from the item text.
''' </summary>
Public Class WorkcodesPanel
    Inherits PanelBase

#Region " Costruttore "

    Public Sub New()
        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
    End Sub

    ''' <summary>
    ''' Pannello sta attualmente caricando
    ''' </summary>
    Private Loading As Boolean = True


#End Region

#Region " Metodi per ListView "

    ''' <summary>
    ''' Aggiunge un item WorkcodeListView alla ListView
    ''' </summary>
    Private Overloads Function AddLVI(ByVal WK As DBWorkCodeInfo) As ListViewItem
        ' Two empty columns are created so that SubItems(1) exists when UpdateLVI writes the
        ' description.
        Dim LVI As New ListViewItem(New String() {"", ""})
        LVI.Tag = WK
        UpdateLVI(LVI)
        WorkcodesListView.Items.Add(LVI)
        Return LVI
    End Function

    ''' <summary>
    ''' Aggiunge un item WorkcodeListView alla ListView
    ''' </summary>
    Private Overloads Function AddLVI(ByVal DR As DataRow) As ListViewItem
        Dim LVI As New ListViewItem(New String() {"", ""})
        LVI.Tag = New DBWorkCodeInfo(DR)
        UpdateLVI(LVI)
        WorkcodesListView.Items.Add(LVI)
        Return LVI
    End Function



    ''' <summary>
    ''' Aggiorna un ListviewItem esistente
    ''' </summary>
    Private Function UpdateLVI(ByVal LVI As ListViewItem) As ListViewItem
        'Mi prendo il workcode associato a questo LVI
        Dim WK As DBWorkCodeInfo = CType(LVI.Tag, DBWorkCodeInfo)
        'Aggiorno l'LVI
        LVI.Text = WK.Code
        LVI.SubItems(1).Text = WK.Description
        ' Inactive codes are drawn grey on grey. Active ones use the system window colours.
        LVI.BackColor = If(WK.Active, SystemColors.Window, Color.LightGray)
        LVI.ForeColor = If(WK.Active, SystemColors.WindowText, Color.DarkGray)
        Return LVI
    End Function

    ''' <summary>
    ''' Ricarica i workcode dal database
    ''' </summary>
    Private Sub ReloadFromDB()
        Dim DT As DataTable
        Dim WhereStr As String = ""

        Try
            'Leggo la tabella dal database
            Select Case ShowToolStripComboBox.SelectedIndex
                ' Index 0 (or no selection) leaves WhereStr empty and lists every code. Index 1
                ' lists only active codes and index 2 only inactive ones. The activation handler
                ' removes items from view using the same meaning.
                Case 1 : WhereStr = "WHERE Active <> 0 "
                Case 2 : WhereStr = "WHERE Active = 0 "
            End Select
            ' WhereStr ends with a space so that it can sit directly before ORDER BY.
            DT = DM.GetDataTable("SELECT * FROM Workcodes " & WhereStr & "ORDER BY Code")

            'Ricarico la listview inserendo un item per ogni workcode
            WorkcodesListView.Items.Clear()

            For Each DR As DataRow In DT.Rows
                AddLVI(DR)
            Next

        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorLoadingWorkcodesFromDB)
        Finally
            DM.CloseConnection()
        End Try

    End Sub

#Region " Esportazione "

    ''' <summary>
    ''' Esporta in Excel
    ''' </summary>
    Private Sub ExportToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToolStripButton.Click
        ZENMEFEN.Data.Export.Std(WorkcodesListView, Me.ParentForm, My.Resources.Lang.ExportWorkcodes, My.Resources.Lang.Workcodes)
    End Sub

#End Region

    Private Function GetNewCode() As Integer
        Try
            ' The proposed code is one above the highest stored code. For example, with MAX(Code)
            ' = 41 the dialog opens with 42.
            Dim Result As Integer = CInt(DM.ExecuteScalar("SELECT MAX(Code) FROM Workcodes", 0) + 1)
            ' No code beyond eight digits is proposed. For example, MAX(Code) = 99999999 gives
            ' 100000000, so 0 is returned instead.
            If Result > 99999999 Then Return 0
            Return Result
        Catch ex As Exception
            ' The caller's Try turns this into the add-error message, so no dialog opens when the
            ' code cannot be generated.
            Throw New ApplicationException(String.Format(My.Resources.Lang.ErrorGeneratingNewWorkcodeCodeFormat, ex.Message), ex)
        Finally
            DM.CloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' Aggiungi workcode
    ''' </summary>
    Private Sub WKAddToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WKAddToolStripButton.Click
        Try
            'Apro il dialog per l'inserimento del workcode
            Using Dlg As New WorkcodeDialog(GetNewCode)
                If Dlg.ShowDialog(Me.ParentForm) = Windows.Forms.DialogResult.OK Then
                    'Se il codice esiste già, mostro un messaggio
                    If CodeExists(Dlg.WorkCode.Code) Then
                        MessageBox.Show(Me.ParentForm, String.Format(My.Resources.Lang.WorkcodeDuplicatedMessage_TextFormat, Dlg.WorkCode.Code), My.Resources.Lang.WorkcodeDuplicatedMessage_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        ' Exit Sub inside the Try still runs the Finally block, so the connection
                        ' is closed.
                        Exit Sub
                    End If
                    'Inserisco il workcode nel database
                    DM.Execute("INSERT INTO Workcodes (Code, Description) VALUES(@Code, @Description)", _
                        DM.CreateParameter("@Code", DbType.String, Dlg.WorkCode.Code), _
                        DM.CreateParameter("@Description", DbType.String, Dlg.WorkCode.Description))
                    'Aggiungo l'item alla listview
                    AddLVI(Dlg.WorkCode)
                End If
            End Using
        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorAddingWorkcode)
        Finally
            DM.CloseConnection()
        End Try
    End Sub

    ''' <summary>
    ''' Verify if a workcode already exists
    ''' </summary>
    Private Function CodeExists(ByVal Code As Integer) As Boolean
        Try
            ' Code is bound as DbType.String here, as in every other statement of this panel.
            Return DM.HasRows("SELECT Code FROM Workcodes WHERE Code = @Code", DM.CreateParameter("@Code", DbType.String, Code))
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Lang.ErrorCheckingExistingWorkcodeFormat, ex.Message), ex)
        Finally
            DM.CloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' Modifica workcode
    ''' </summary>
    Private Sub WKEditToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WKEditToolStripButton.Click

        Dim WK As DBWorkCodeInfo
        Dim LVI As ListViewItem
        ' Edit is enabled only when exactly one item is selected, and double-click checks this
        ' too, so index 0 is the item to edit.
        LVI = WorkcodesListView.SelectedItems(0)
        WK = CType(LVI.Tag, DBWorkCodeInfo)

        Try
            'Apro il dialog per l'inserimento del workcode
            Using Dlg As New WorkcodeDialog(WK)
                If Dlg.ShowDialog(Me.ParentForm) = Windows.Forms.DialogResult.OK Then
                    ' The special-code, reference and duplicate checks run only when the code
                    ' changes. An edit to the description alone goes straight to the UPDATE.
                    If WK.Code <> Dlg.WorkCode.Code Then
                        'Se sono un workcode speciale non permetto la modifica
                        If WK.Code = 0 Then
                            ' Code 0 is special. Its description can be edited, but it cannot be
                            ' given a new code.
                            MessageBox.Show(Me.ParentForm, My.Resources.Lang.SpecialWorkcodeNotEditableMessage_Text, My.Resources.Lang.SpecialWorkcodeNotEditableMessage_Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                        'Mi accerto che non ci siano riferimenti a questo workcode
                        If DM.HasRows("SELECT WorkCode FROM Timbs WHERE WorkCode = @Code LIMIT 1", DM.CreateParameter("@Code", DbType.String, WK.Code)) Then
                            ' Rows in Timbs store the code itself, so a code they reference cannot
                            ' be renumbered.
                            MessageBox.Show(Me.ParentForm, String.Format(My.Resources.Lang.WorkcodeReferencedMessage_TextFormat, WK.Code), My.Resources.Lang.WorkcodeReferencedMessage_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        End If
                        'Se il codice esiste già, mostro un messaggio
                        If CodeExists(Dlg.WorkCode.Code) Then
                            MessageBox.Show(Me.ParentForm, String.Format(My.Resources.Lang.WorkcodeDuplicatedMessage_TextFormat, Dlg.WorkCode.Code), My.Resources.Lang.WorkcodeDuplicatedMessage_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        End If
                    End If
                    'Modifico il workcode nel database
                    DM.Execute("UPDATE Workcodes SET Code = @NewCode, Description = @NewDescription WHERE Code = @Code", _
                        DM.CreateParameter("@Code", DbType.String, CType(LVI.Tag, DBWorkCodeInfo).Code), _
                        DM.CreateParameter("@NewCode", DbType.String, Dlg.WorkCode.Code), _
                        DM.CreateParameter("@NewDescription", DbType.String, Dlg.WorkCode.Description))
                    'Aggiorno l'LVI
                    LVI.Tag = Dlg.WorkCode
                    ' The WHERE clause above took the old code from the Tag, so the Tag is swapped
                    ' for the dialog's object only after the UPDATE has run.
                    UpdateLVI(LVI)
                End If
            End Using
        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorUpdatingWorkcode)
        Finally
            DM.CloseConnection()
        End Try

    End Sub

    ''' <summary>
    ''' Selezione workcode nella listview
    ''' </summary>
    Private Sub WorkcodesListView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WorkcodesListView.SelectedIndexChanged
        ' Edit needs exactly one selected item, while delete works on one or more. The
        ' context-menu items follow the toolbar buttons.
        WKEditToolStripButton.Enabled = (WorkcodesListView.SelectedItems.Count = 1)
        WKRemoveToolStripButton.Enabled = (WorkcodesListView.SelectedItems.Count > 0)
        ModificaToolStripMenuItem.Enabled = WKEditToolStripButton.Enabled
        EliminaToolStripMenuItem.Enabled = WKRemoveToolStripButton.Enabled
    End Sub

    ''' <summary>
    ''' Cancella workcodes
    ''' </summary>
    Private Sub WKRemoveToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WKRemoveToolStripButton.Click
        Dim WK As DBWorkCodeInfo
        Dim Stmt As IDbCommand

        Try
            'Chiedo conferma
            If MessageBox.Show(Me.ParentForm, My.Resources.Lang.WorkcodesDeleteConfirmMessage_Text, My.Resources.Lang.WorkcodesDeleteConfirmMessage_Title, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> System.Windows.Forms.DialogResult.OK Then Exit Sub

            'Comincio la transazione
            DM.CreateTransaction()

            'Preparo lo statement per cancellare
            Stmt = DM.CreateCommand("DELETE FROM Workcodes WHERE Code = @Code", DM.CreateParameter("@Code", DbType.String, Nothing))

            'Cancello tutti i workcodes selezionati
            For Each LVI As ListViewItem In WorkcodesListView.SelectedItems
                ' Code 0 skips the Timbs check and is always deleted. A referenced code gets a
                ' message and is kept, while the rest of the selection is still deleted inside the
                ' same transaction.
                WK = CType(LVI.Tag, DBWorkCodeInfo)
                'Prima di cancellare il workcode, verifico che non sia utilizzato in qualche timbratura
                If WK.Code > 0 AndAlso DM.HasRows("SELECT WorkCode FROM Timbs WHERE WorkCode = @Code LIMIT 1", DM.CreateParameter("@Code", DbType.String, WK.Code)) Then
                    MessageBox.Show(Me.ParentForm, String.Format(My.Resources.Lang.WorkcodeReferencedCannotDelete_TextFormat, WK.Code), My.Resources.Lang.WorkcodeReferencedCannotDelete_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    'Imposto il parametro
                    DataMaster.SetParameter(Stmt, "@Code", WK.Code)
                    'Cancello il workcode
                    DM.Execute(Stmt)
                    'Elimino nella listview
                    LVI.Remove()
                End If
            Next

            'Concludo la transazione
            DM.CommitTransaction()

        Catch ex As Exception
            'Annullo la transazione
            DM.RollBackTransaction()
            ElabEx(ex, My.Resources.Lang.ErrorDeletingWorkcode)
            ' After a rollback, items already removed from the ListView would no longer match the
            ' database, so the list is rebuilt from it.
            ReloadFromDB()
        Finally
            DM.CloseConnection()
        End Try

    End Sub

    ''' <summary>
    ''' Comando "Carica su terminale" toolstrip "workcodes"
    ''' </summary>
    Private Sub UpdateDevicesToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateDevicesToolStripButton.Click
        Dim DPD As DevicesProgressDialog = Nothing
        Dim Devices As ZTermList = Terms.GetActiveDevices(TriState.False, TriState.True)
        Dim SuccessList As New System.Text.StringBuilder
        Dim ErrorList As New System.Text.StringBuilder
        Dim TermErrors As New Dictionary(Of ZTerm, String)

        Try
            'Creo il dialog e lo mostro
            DPD = New DevicesProgressDialog(Devices, "Aggiornamento ordini di lavoro...", True, True)
            DPD.Show(MainFrm)
            DPD.TopMost = True
            ' This lets the progress dialog paint before the loop blocks the UI thread on terminal
            ' I/O.
            Application.DoEvents()

            'Processo tutti i terminali
            For Each Term As ZTerm In Devices
                ' Each terminal has its own Try, so a failure is recorded for that terminal and
                ' the loop moves on. The Finally block disconnects even when the connection
                ' failed.
                Try
                    AddLog(EventType.Info, Term, "Avvio aggiornamento ordini di lavoro...")

                    DPD.CurrentTerm = Term
                    DPD.Status = String.Format(My.Resources.Lang.SendingWorkcodesToFormat, Term.StandardName)

                    'Connetto il terminale
                    Dim ConnectResult As ConnectResult = Term.Connect(0)
                    If ConnectResult <> ConnectResult.OK Then
                        AddLog(EventType.Warning, Term, "Errore connessione terminale : " & ConnectResult.ToString)
                        ' Throwing sends a failed connection into the per-terminal Catch, which
                        ' lists the terminal as failed.
                        Throw New ZTermConnectException(Term, ConnectResult)
                    End If

                    'Svuoto la lista dei workcodes
                    Term.ClearWorkcodes()

                    'Carico i workcodes, limitandomi a quelli attivi
                    For Each DR As DataRow In DM.GetDataTable("SELECT * FROM Workcodes WHERE Active <> 0").Rows
                        ' The terminal's list was cleared first and only active codes are written,
                        ' so codes that have been deactivated disappear from the terminal.
                        Dim WK As New DBWorkCodeInfo(DR)
                        Term.WriteWorkCode(WK)
                    Next

                    'Operazione riuscita
                    If SuccessList.Length > 0 Then SuccessList.Append(", ")
                    ' The terminal names are joined with ", " for the log and the result message,
                    ' for example "T1, T2".
                    SuccessList.Append(Term.StandardName)

                Catch ex As Exception
                    'Segnalo errore
                    DPD.SetTermError(Term)
                    If ErrorList.Length > 0 Then ErrorList.Append(", ")
                    ErrorList.Append(Term.StandardName)
                    'Elaboro l'eccezione
                    ElabEx(ex, String.Format(My.Resources.Lang.ErrorUpdatingWorkcodesToFormat, Term.StandardName))
                Finally
                    'Disconnetto il terminale
                    Term.Disconnect(False)
                End Try
            Next

            'Scrivo log riuscite/errori
            If SuccessList.Length > 0 Then AddLog(EventType.Info, String.Format("Ordini di lavoro inviati a: {0}", SuccessList.ToString))
            If ErrorList.Length > 0 Then AddLog(EventType.Info, String.Format("Errore invio ordini di lavoro a: {0}", ErrorList.ToString))

            'Visualizzo i risultati...
            MessageboxShowResult(DPD, SuccessList.ToString, ErrorList.ToString, TermErrors, My.Resources.Lang.WorkcodeSendReport_Title)

        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorSendingWorkcodes)
        Finally
            ' The progress dialog is disposed even when the loop throws.
            If DPD IsNot Nothing Then
                DPD.Dispose()
                DPD = Nothing
            End If
            DM.CloseConnection()
        End Try
    End Sub

    ''' <summary>
    ''' Gestione ricezione da terminali
    ''' </summary>
    Private Sub ReceiveFromDeviceToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReceiveFromDeviceToolStripButton.Click
        Dim Term As ZTerm = Nothing
        Try
            'Chiedo terminale da cui ricevere i workcodes
            Using dlg As New DevicesDialog(Terms.GetActiveDevices(TriState.False, TriState.True), My.Resources.Lang.WorkcodeReceiveFrom_Title, My.Resources.Lang.WorkcodeReceiveFrom_Description, False, True, DevicesDialog.PreferredNetworkProtocolEnum.Auto)
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                'Scarico un terminale
                Term = dlg.SelectedDevice

                AddLog(EventType.Info, Term, "Connessione a terminale...")

                'Connetto il terminale
                Dim ConnectResult As ConnectResult = Term.Connect(0)
                If ConnectResult <> ConnectResult.OK Then
                    AddLog(EventType.Warning, Term, "Errore connessione terminale: " & ConnectResult.ToString)
                    Throw New ZTermConnectException(Term, ConnectResult)
                End If

                AddLog(EventType.Info, Term, "Terminale connesso. Ricezione workcodes...")

                'Scarico i workcodes dal terminale
                Dim WKList As WorkCodesList = Term.GetAllWorkcodes()

                'Memorizzo i workcodes nel database
                DM.CreateTransaction()
                For Each WK As WorkCodeInfo In WKList
                    ' Every received code is stored as active. With INSERT OR REPLACE, a row that
                    ' clashes on a unique key is replaced rather than rejected. Codes not sent by
                    ' the terminal are left untouched.
                    DM.Execute("INSERT OR REPLACE INTO Workcodes (Code, Description, Active) VALUES(@Code, @Description, 1)", _
                        DM.CreateParameter("@Code", DbType.String, WK.Code), _
                        DM.CreateParameter("@Description", DbType.String, WK.Description))
                Next
                ' The commit comes before ReloadFromDB, so the list shows the stored result.
                DM.CommitTransaction()

                'Aggiorno la listview
                ReloadFromDB()

                'Messaggio di conferma
                AddLog(EventType.Info, Term, "Workcodes ricevuti")
            End If
            End Using
        Catch ex As Exception
            DM.RollBackTransaction()
            ElabEx(ex, My.Resources.Lang.ErrorReceivingWorkcodesFromDevice)
        Finally
            'Disconnetto il terminale
            If Term IsNot Nothing Then Term.Disconnect(False)
            DM.CloseConnection()
        End Try
    End Sub

    ''' <summary>
    ''' Click del menu aggiungi: processa il click sul pulsante add della toolstrip
    ''' </summary>
    Private Sub AggiungiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AggiungiToolStripMenuItem.Click
        WKAddToolStripButton.PerformClick()
    End Sub

    ''' <summary>
    ''' Click del menu modifica: processa il click sul pulsante edit della toolstrip
    ''' </summary>
    Private Sub ModificaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModificaToolStripMenuItem.Click
        WKEditToolStripButton.PerformClick()
    End Sub

    ''' <summary>
    ''' Click del menu elimina: processa il click sul pulsante delete della toolstrip
    ''' </summary>
    Private Sub EliminaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EliminaToolStripMenuItem.Click
        WKRemoveToolStripButton.PerformClick()
    End Sub

#Region " Ordinamento "
    ''' <summary>
    ''' Comparer utilizzato per ordinare la listview
    ''' </summary>
    Private Class WorkcodeItemSorter
        Implements System.Collections.IComparer

        ''' <summary>
        ''' Items are ordered by code, matching the ORDER BY Code used when loading. This keeps
        ''' items added later by AddLVI in code order. Equal codes compare as 0.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim WK1, WK2 As DBWorkCodeInfo
            WK1 = CType(CType(x, ListViewItem).Tag, DBWorkCodeInfo)
            WK2 = CType(CType(y, ListViewItem).Tag, DBWorkCodeInfo)

            'Codice
            If WK1.Code < WK2.Code Then Return -1
            If WK1.Code > WK2.Code Then Return 1

            Return 0
        End Function
    End Class
#End Region

#End Region

#Region " Load "

    Private Sub WorkcodesPanel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            UI.RegisterContainerControl(Me)
            UI.RegisterToolStrip(PanelToolStrip, 16)
            UI.ResizeComponents(Me.FindForm)


            ' The sorter is set before the first load.
            WorkcodesListView.ListViewItemSorter = New WorkcodeItemSorter

            'Imposto visualizza combobox su attivi
            ShowToolStripComboBox.SelectedIndex = 1

            'Carico ordini di lavoro
            ReloadFromDB()
        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorLoading)
        Finally
            DM.CloseConnection()
            ' Cleared only here, after the initial filter is set and the list loaded, so filter
            ' changes from then on reload the list.
            Loading = False
        End Try
    End Sub

#End Region

#Region " Doppio click in listview "

    Private Sub WorkcodesListView_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WorkcodesListView.DoubleClick
        If WorkcodesListView.SelectedItems.Count = 1 Then WKEditToolStripButton.PerformClick()
    End Sub

#End Region

    Private Sub WorkcodesPanel_Closing() Handles Me.Closing
        MainFrm.RefreshDefaultPanelInfo(False)
    End Sub

    Private Sub ShowToolStripComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowToolStripComboBox.SelectedIndexChanged
        ' The Load handler sets SelectedIndex while Loading is still True, so this returns early
        ' and the list is read only once, by the Load handler's own ReloadFromDB call.
        If Loading Then Exit Sub
        ReloadFromDB()
    End Sub

    Private Sub WKContextMenuStrip_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles WKContextMenuStrip.Opening
        'Vedo se ho selezionato dei workcodes attivi...
        Dim HaveActive As Boolean = False
        Dim HaveDeactive As Boolean = False
        For Each LVI As ListViewItem In WorkcodesListView.SelectedItems
            ' A mixed selection enables both Activate and Deactivate.
            If CType(LVI.Tag, DBWorkCodeInfo).Active Then
                HaveActive = True
            Else
                HaveDeactive = True
            End If
        Next

        'Abilito i menu
        AttivaToolStripMenuItem.Enabled = HaveDeactive
        DisattivaToolStripMenuItem.Enabled = HaveActive

    End Sub

    Private Sub Attiva_DisattivaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttivaToolStripMenuItem.Click, DisattivaToolStripMenuItem.Click
        ' Static: the command is built on the first click and reused by every later one.
        Static Stmt As IDbCommand = Nothing
        Dim WK As DBWorkCodeInfo
        ' One handler serves both menu items, and the sender tells which action was chosen.
        Dim MakeActive As Boolean = (sender Is AttivaToolStripMenuItem)

        Try
            If Stmt Is Nothing Then Stmt = DM.CreateCommand("UPDATE Workcodes SET Active = @Active WHERE Code = @Code", DM.CreateParameter("@Active", DbType.Boolean, True), DM.CreateParameter("@Code", DbType.String, Nothing))

            'Comincio la transazione
            DM.CreateTransaction()

            'Attivo/disattivo i workcodes
            For Each LVI As ListViewItem In WorkcodesListView.SelectedItems
                WK = CType(LVI.Tag, DBWorkCodeInfo)
                DataMaster.SetParameters(Stmt, New ParamValue("@Code", WK.Code), New ParamValue("@Active", MakeActive))
                DM.Execute(Stmt)
                ' The Tag's flag is updated too, so UpdateLVI colours the item correctly and the
                ' next menu opening sees the new state.
                WK.Active = MakeActive
                ' An item that no longer matches the current filter is removed instead of being
                ' recoloured, keeping the view consistent with what ReloadFromDB would show.
                If ShowToolStripComboBox.SelectedIndex = 1 AndAlso Not MakeActive Then
                    'Sto mostrando solo quelli attivi e questo è diventato inattivo, quindi lo tolgo
                    LVI.Remove()
                ElseIf ShowToolStripComboBox.SelectedIndex = 2 AndAlso MakeActive Then
                    'Sto mostrando solo quelli inattivi e questo è diventato attivo, quindi lo tolgo
                    LVI.Remove()
                Else
                    'Il workcode deve rimanere visibile, quindi lo aggiorno
                    UpdateLVI(LVI)
                End If
            Next

            'Concludo la transazione
            DM.CommitTransaction()

        Catch ex As Exception
            'Annullo la transazione
            DM.RollBackTransaction()
            ElabEx(ex, My.Resources.Lang.ErrorActivatingDeactivatingWorkcodes)
        Finally
            DM.CloseConnection()
        End Try


    End Sub

End Class
