' Shows the user master list in a list view and lets the operator filter, sort, add, edit, delete,
' activate, group and manage fingerprints of users, and exchange users with devices. The full user
' list is loaded once into `AllUsers` and cached there; `RefreshData` rebuilds the visible rows
' from that cache and rereads the database only when asked. `CreateLVI` and `UpdateLVI` turn each
' `DBUserInfo` into a row and keep the object in the row's Tag, so the handlers read the selected
' users back from the Tags. Changes that touch several users run in one `DM` transaction and roll
' back as a whole. The `Loading` flag keeps combo box events from refreshing the list while the
' panel fills the combos itself.
Imports ZENMEFEN
Imports System.Text
Imports ZENMEFEN.WinForms
Imports ZENMEFEN.ZLib
Imports ZENMEFEN.PELLERIACom.My.Resources

Public Class UsersPanel
    Inherits PanelBase

    ''' <summary>
    ''' Sorts list view rows by the `DBUserInfo` stored in each row's Tag, not by the cell text, so
    ''' it needs every row to come from `CreateLVI`.
    ''' </summary>
    Private Class UserItemSorter
        Implements IComparer

        Public Enum UserFieldEnum
            Name
            Surname
            Code
            RFID
        End Enum

        ''' <summary>
        ''' Field and direction are changed by the column-click handler; the defaults give an
        ''' ascending sort by code when the panel first opens.
        ''' </summary>
        Public Field As UserFieldEnum = UserFieldEnum.Code
        Public Ascending As Boolean = True

        ''' <summary>
        ''' Name, Surname and Code use `String.Compare`, which is culture-aware, while RFID is
        ''' compared as a number. For example, RFID 5 against 12 gives -1, so 5 sorts first; if
        ''' Ascending is False the result becomes 1 and 12 sorts first.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim LVIx As ListViewItem = CType(x, ListViewItem)
            Dim LVIy As ListViewItem = CType(y, ListViewItem)
            Dim CFR As Integer
            Dim UserX As DBUserInfo = CType(LVIx.Tag, DBUserInfo)
            Dim UserY As DBUserInfo = CType(LVIy.Tag, DBUserInfo)

            Select Case Field
                Case UserFieldEnum.Name
                    CFR = String.Compare(UserX.Name, UserY.Name)

                Case UserFieldEnum.Surname
                    CFR = String.Compare(UserX.Surname, UserY.Surname)

                Case UserFieldEnum.Code
                    CFR = String.Compare(UserX.Code, UserY.Code)

                Case UserFieldEnum.RFID
                    If UserX.RFID = UserY.RFID Then
                        CFR = 0
                    Else
                        CFR = If(UserX.RFID < UserY.RFID, -1, 1)
                    End If
            End Select

            If Ascending Then
                Return CFR
            Else
                Return CFR * -1
            End If
        End Function
    End Class

    ''' <summary>
    ''' Starts True so that combo box selection events raised while the panel loads don't call
    ''' `RefreshData` before the users are read.
    ''' </summary>
    Private Loading As Boolean = True
    ''' <summary>
    ''' Cache of every user, filled from `DB.GetAllUsers`. The filters in `RefreshData` work on this
    ''' cache, and the add, edit and delete handlers keep it in step with the list view.
    ''' </summary>
    Private AllUsers As DBUsersList
    Private Sorter As New UserItemSorter
    ''' <summary>
    ''' Group list loaded by `ReloadGroups`. It feeds the group filter combo and is handed to the
    ''' groups dialog.
    ''' </summary>
    Private Groups As UsersGroupsList
    ''' <summary>
    ''' Set once the "set group" submenu has been filled. The groups button clears it so the submenu
    ''' is rebuilt on its next opening.
    ''' </summary>
    Private GroupsMenuWasCreated As Boolean = False
    ''' <summary>
    ''' Group menu items created at run time, kept so they can be removed from the submenu and
    ''' disposed when the groups change.
    ''' </summary>
    Private GroupsMenuItems As New List(Of ToolStripMenuItem)

    Public Sub New()
        ' Chiamata obbligatoria per il designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Builds a new row by passing an empty item through `UpdateLVI`, so new and refreshed rows are
    ''' filled by the same code.
    ''' </summary>
    Private Function CreateLVI(ByVal U As DBUserInfo) As ListViewItem
        Dim LVI As New ListViewItem

        UpdateLVI(LVI, U)

        Return LVI
    End Function


    ''' <summary>
    ''' First pads the item with empty subitems up to the column count, because the fixed indexes 0
    ''' to 8 below need at least nine cells. The Tag is set to the user, which is what the sorter
    ''' and every selection handler read back.
    ''' </summary>
    Private Function UpdateLVI(ByVal LVI As ListViewItem, ByVal U As DBUserInfo) As ListViewItem
        While (LVI.SubItems.Count < UsersListView.Columns.Count)
            LVI.SubItems.Add("")
        End While

        LVI.SubItems(0).Text = U.Code
        LVI.SubItems(1).Text = U.Surname
        LVI.SubItems(2).Text = U.Name
        LVI.SubItems(3).Text = If(U.RFID > 0, CStr(U.RFID), "")
        LVI.SubItems(4).Text = If(U.Password Is Nothing, Lang.No, Lang.Yes)
        LVI.SubItems(5).Text = If(U.Type = UserPrivileges.User, Lang.User, Lang.Administrator)
        LVI.SubItems(6).Text = If(U.Fingerprints.Count <> 0, CStr(U.Fingerprints.Count), "-")
        LVI.SubItems(7).Text = If(U.Group Is Nothing, "", U.Group.Name)

        Dim WebAccessText As String
        ' The web access cell starts with yes or no. With `PermAccess` and a set password it lists
        ' the allowed areas, comma separated, and ends with " (1)" when the password is stored as
        ' plain text. For example, if `PermCartellino` and `PermPresenti` are set with
        ' `PlainText`, the cell reads "yes: " followed by the two short labels and " (1)". Any
        ' status other than the three known values is shown as no, with the status name.
        Select Case U.WebPasswordStatus
            Case WebPasswordStatusEnum.NotSet
                WebAccessText = Lang.No.ToLower & ":" & Lang.PasswordNotSet.ToLower

            Case WebPasswordStatusEnum.PlainText, WebPasswordStatusEnum.Encrypted
                If U.PermAccess Then
                    WebAccessText = ""
                    If U.PermCartellino Then
                        If WebAccessText <> "" Then WebAccessText &= ", "
                        WebAccessText &= Lang.CartellinoShort.ToLower
                    End If

                    If U.PermTimb Then
                        If WebAccessText <> "" Then WebAccessText &= ", "
                        WebAccessText &= Lang.TimbraturaShort.ToLower
                    End If

                    If U.PermPresenti Then
                        If WebAccessText <> "" Then WebAccessText &= ", "
                        WebAccessText &= Lang.PresentiShort.ToLower
                    End If

                    If U.WebPasswordStatus = WebPasswordStatusEnum.PlainText Then
                        WebAccessText &= " (1)"
                    End If
                    WebAccessText = Lang.Yes.ToLower & ": " & WebAccessText
                Else
                    WebAccessText = Lang.No.ToLower & ": " & Lang.AccessDenied.ToLower
                End If
            Case Else
                WebAccessText = Lang.No.ToLower & ": " & String.Format(Lang.PasswordStatusUnknown.ToLower, U.WebPasswordStatus.ToString)
        End Select
        LVI.SubItems(8).Text = WebAccessText

        LVI.Tag = U
        ' Inactive users get the "I_" image keys, whose images are built in the Load handler, and
        ' text blended toward the window color.
        LVI.ImageKey = If(U.Active, "", "I_") & If(U.Type = UserPrivileges.User, "User", "Administrator")
        LVI.ForeColor = If(U.Active, SystemColors.WindowText, Drawing2.Colors.Mix(SystemColors.WindowText, SystemColors.Window, 0.8F))

        Return LVI
    End Function


    ''' <summary>
    ''' Walks every row and returns the first whose Tag ID matches, or Nothing when none does.
    ''' </summary>
    Private Function GetLVIByID(ByVal UserID As Integer) As ListViewItem
        For Each LVI As ListViewItem In UsersListView.Items
            If CInt(CType(LVI.Tag, DataRow).Item("ID")) = UserID Then
                Return LVI
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Asks the main form to refresh its default panel info when this panel closes.
    ''' </summary>
    Private Sub UsersPanel_Closing() Handles Me.Closing
        MainModule.MainFrm.RefreshDefaultPanelInfo(False)
    End Sub

    ''' <summary>
    ''' Rebuilds the group filter combo and keeps the current choice if that group still exists. ID
    ''' 0 means all users and -1 means users with no group; real groups follow with their own IDs.
    ''' </summary>
    Private Sub ReloadGroups()
        ' Salvo la selezione attuale
        Dim SelectedGroupID As Integer = IDText(Of Integer).GetSelectedID(GroupsToolStripComboBox, 0)

        ' `Loading` keeps the combo's `SelectedIndexChanged` from refreshing the list while items
        ' are cleared and added. The Finally sets it back to False.
        Loading = True
        Try
            Groups = DB.LoadUsersGroups

            GroupsToolStripComboBox.Items.Clear()
            GroupsToolStripComboBox.Items.Add(New IDText(Of Integer)(0, "- " & Lang.AllMasculine.ToUpper & " -"))
            GroupsToolStripComboBox.Items.Add(New IDText(Of Integer)(-1, "- " & Lang.Unassigned.ToUpper & " -"))
            For Each G As UsersGroupInfo In Groups
                GroupsToolStripComboBox.Items.Add(New IDText(Of Integer)(G.ID, G.Name))
            Next

            ' Ripristino selezione
            GroupsToolStripComboBox.SelectedIndex = IDText(Of Integer).FindIndexByID(GroupsToolStripComboBox, SelectedGroupID, -1)

            ' The saved ID is gone, for example because the group was deleted, so the filter falls
            ' back to "all". The list is refreshed directly because `Loading` stops the event
            ' handler from doing it.
            If GroupsToolStripComboBox.SelectedIndex = -1 Then
                ' Non ho trovato un gruppo corrispondente, seleziono TUTTO e refresh
                GroupsToolStripComboBox.SelectedIndex = 0
                RefreshData()
            End If


        Finally
            Loading = False
        End Try
    End Sub

    ''' <summary>
    ''' Order matters here. The gray images must exist before any row uses an "I_" key, and the
    ''' sorter is attached before the first fill. `Loading` is set again after `ReloadGroups`,
    ''' because that call sets it to False in its own Finally.
    ''' </summary>
    Private Sub UsersPanel_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Try

            ' Creo immagini
            Dim IgrayImage As Color = Color.FromArgb(200, SystemColors.Window)
            ' Inactive user icons are made by tinting the normal icons with a semi-transparent
            ' window color, and are stored under the "I_" keys.
            UsersImageList.Images.Add("I_User", Drawing2.BitmapEffects.AlphaColorize(CType(UsersImageList.Images("User"), Bitmap), IgrayImage))
            UsersImageList.Images.Add("I_Administrator", Drawing2.BitmapEffects.AlphaColorize(CType(UsersImageList.Images("Administrator"), Bitmap), IgrayImage))

            Call UI.RegisterContainerControl(Me)
            Call UI.RegisterToolStrip(PanelToolStrip, 16)
            Call UI.RegisterToolStrip(CommToolStrip, 16)
            Call UI.ResizeComponents(Me.FindForm)

            ' Carico elenco
            ShowToolStripComboBox.SelectedIndex = 1

            UsersListView.ListViewItemSorter = Sorter

            ' Carico gruppi
            Call ReloadGroups()

            Loading = True

            MemorizzaDaLettoreUSBToolStripMenuItem.Visible = MainModule.Config.ShowAdvancedControls

            ' Refresh vero

            RefreshData(True)
        Catch ex As Exception
            ElabEx(ex, Lang.ErrorLoadingUsers)
        Finally
            Loading = False
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the visible rows from `AllUsers`, applying three filters in turn. The view combo
    ''' uses index 0 for all users, 1 for active only and 2 for inactive only. The text filter looks
    ''' for the upper-cased trimmed text in name, surname, code or RFID. The group combo uses 0 for
    ''' all, -1 for no group, or a group ID. Pass True to reread `AllUsers` from the database first.
    ''' </summary>
    Public Sub RefreshData(Optional ByVal ReloadFromDB As Boolean = False)
        ' Index 1, for example, sets only `FilterShowOnlyActive`, so the check below keeps just
        ' active users.
        Dim FilterShowOnlyActive As Boolean = ShowToolStripComboBox.SelectedIndex = 0 OrElse ShowToolStripComboBox.SelectedIndex = 1
        Dim FilterShowOnlyInactive As Boolean = ShowToolStripComboBox.SelectedIndex = 0 OrElse ShowToolStripComboBox.SelectedIndex = 2
        Dim Filter As String = FilterToolStripTextBox.Text.Trim.ToUpper

        ' Salvo la selezione attuale
        Dim SelectedGroupID As Integer = IDText(Of Integer).GetSelectedID(GroupsToolStripComboBox, 0)

        Try
            If ReloadFromDB Then
                AllUsers = DB.GetAllUsers
            End If

            ' The sorter is detached while rows are added so they aren't re-sorted on every
            ' insert. Reattaching it in the Finally sorts the whole list once.
            UsersListView.ListViewItemSorter = Nothing
            UsersListView.BeginUpdate()
            UsersListView.Items.Clear()

            ' Ciclo elenco utenti
            For Each U As DBUserInfo In AllUsers

                ' Filtro visualizzazione
                If (FilterShowOnlyActive AndAlso U.Active) OrElse (FilterShowOnlyInactive AndAlso Not U.Active) Then
                    ' Filtro di testo
                    If Filter = "" OrElse U.Name.ToUpper.Contains(Filter) OrElse U.Surname.ToUpper.Contains(Filter) OrElse U.Code.ToUpper.Contains(Filter) OrElse CStr(U.RFID).Contains(Filter) Then
                        ' Filtro gruppo
                        If SelectedGroupID = 0 OrElse (SelectedGroupID = -1 AndAlso U.Group Is Nothing) OrElse (SelectedGroupID > 0 AndAlso U.Group IsNot Nothing AndAlso SelectedGroupID = U.Group.ID) Then

                            UsersListView.Items.Add(CreateLVI(U))

                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            ElabEx(ex, Lang.ErrorLoadingUsers)

        Finally
            UsersListView.ListViewItemSorter = Sorter
            UsersListView.EndUpdate()
            ' Closes the database connection whether or not the list was reread.
            DM.CloseConnection()

        End Try

    End Sub

    ''' <summary>
    ''' The dialog gets the whole user list. When it returns OK, the new user is added to both the
    ''' cache and the list view without rereading the database.
    ''' </summary>
    Private Sub UserAddToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UserAddToolStripButton.Click
        Try
            Using UserDialog As New UserDialog(AllUsers)
                If UserDialog.ShowDialog(MainModule.MainFrm) = Windows.Forms.DialogResult.OK Then
                    AllUsers.Add(UserDialog.SelectedUser)
                    UsersListView.Items.Add(CreateLVI(UserDialog.SelectedUser))
                End If
            End Using
        Catch ex As Exception
            ElabEx(ex, Lang.ErrorCreatingUser)
        End Try
    End Sub

    Private Sub UserRemoveToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserRemoveToolStripButton.Click

        Dim CFR As DialogResult
        Dim U As DBUserInfo
        Dim UID As Integer = 0
        Dim UName As String = ""

        ' The prompt uses singular or plural text depending on how many rows are selected. Cancel
        ' leaves before anything is touched.
        If MessageBox.Show(If(UsersListView.SelectedItems.Count = 1, Lang.UserDeleteConfirm_Text, Lang.UsersDeleteConfirm_Text), If(UsersListView.SelectedItems.Count = 1, Lang.UserDeleteConfirm_Title, Lang.UsersDeleteConfirm_Title), MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Cancel Then Exit Sub


        Try


            ' Check utenza attiva con timbrature
            Dim LVI As ListViewItem

            ' First pass, before any delete: each user with associated data needs its own
            ' confirmation, and a single Cancel aborts the whole operation.
            For Each LVI In UsersListView.SelectedItems
                U = CType(LVI.Tag, DBUserInfo)
                If DB.UserHasAssociatedData(U.ID) Then
                    ' Chiedo conferma
                    CFR = MessageBox.Show(String.Format(Lang.UserWithTimbsDeleteConfirm_TextFormat, U.FullName), Lang.UserWithTimbsDeleteConfirm_Title, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
                    If CFR = Windows.Forms.DialogResult.Cancel Then
                        MessageBox.Show(Lang.CancelledOperationByUser & ". " & Lang.NoDeleteHasBeenDone & ".", Lang.CancelledOperation, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If
            Next LVI

            ' `UID` and `UName` follow the user being deleted, so the error messages in the Catch
            ' blocks name the user that failed.
            UID = 0
            UName = ""

            ' All deletions share one transaction, and each deleted user is dropped from the cache
            ' and the list view as the loop goes.
            DM.CreateTransaction()
            For Each LVI In UsersListView.SelectedItems
                U = CType(LVI.Tag, DBUserInfo)
                UID = U.ID
                UName = U.FullName

                DB.DeleteUser(U, False, True)
                AllUsers.Remove(U.ID)
                LVI.Remove()
            Next LVI
            DM.CommitTransaction()

            ' The buttons are disabled directly because the deleted rows were selected.
            UserRemoveToolStripButton.Enabled = False
            UserEditToolStripButton.Enabled = False

        Catch appEx As ApplicationException
            ' An `ApplicationException` rolls back, reloads the cache from the database so it
            ' matches the rolled-back data, logs a warning, and then rebuilds the rows from that
            ' cache.
            DM.RollBackTransaction()
            AllUsers = DB.GetAllUsers
            AddLog(EventType.Warning, "Errore cancellazione utente con ID = " & UID & ", nome: " & UName & ": " & appEx.Message & ". Operazione annullata")
            MessageBox.Show(appEx.Message, String.Format(Lang.ErrorDeletingUserFormat, UName) & ": " & Lang.CancelledOperation, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            RefreshData()
        Catch ex As Exception
            ' Any other error rolls back and refreshes from the database, so users already removed
            ' from the cache in this loop come back.
            DM.RollBackTransaction()
            ElabEx(ex, String.Format(Lang.ErrorDeletingUserFormat, UName) & " (ID=" & UID & "): " & Lang.CancelledOperation)
            RefreshData(True)
        Finally
            DM.CloseConnection()
        End Try

    End Sub

    ''' <summary>
    ''' Clicking the column already sorted reverses the direction; clicking another of the first
    ''' four columns sorts it ascending. Other columns leave the sort as it is and skip the re-sort.
    ''' </summary>
    Private Sub UsersListView_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles UsersListView.ColumnClick

        Select Case e.Column
            Case 0  ' Codice
                If Sorter.Field = UserItemSorter.UserFieldEnum.Code Then
                    Sorter.Ascending = Not Sorter.Ascending
                Else
                    Sorter.Ascending = True
                    Sorter.Field = UserItemSorter.UserFieldEnum.Code
                End If

            Case 1  ' Cognome
                If Sorter.Field = UserItemSorter.UserFieldEnum.Surname Then
                    Sorter.Ascending = Not Sorter.Ascending
                Else
                    Sorter.Ascending = True
                    Sorter.Field = UserItemSorter.UserFieldEnum.Surname
                End If

            Case 2  ' Nome
                If Sorter.Field = UserItemSorter.UserFieldEnum.Name Then
                    Sorter.Ascending = Not Sorter.Ascending
                Else
                    Sorter.Ascending = True
                    Sorter.Field = UserItemSorter.UserFieldEnum.Name
                End If

            Case 3  ' RFID
                If Sorter.Field = UserItemSorter.UserFieldEnum.RFID Then
                    Sorter.Ascending = Not Sorter.Ascending
                Else
                    Sorter.Ascending = True
                    Sorter.Field = UserItemSorter.UserFieldEnum.RFID
                End If

            Case Else
                ' Non identificata
                Exit Sub
        End Select

        UsersListView.Sort()

    End Sub

    ''' <summary>
    ''' Double-clicking a selected row runs the edit button's action.
    ''' </summary>
    Private Sub UsersListView_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles UsersListView.DoubleClick

        If UsersListView.SelectedItems.Count > 0 Then
            UserEditToolStripButton.PerformClick()
        End If

    End Sub


    ''' <summary>
    ''' Edit and the USB fingerprint capture need exactly one selected user, while delete, the
    ''' fingerprints menu and fingerprint delete need at least one. Activate is enabled when any
    ''' selected user is inactive, and deactivate when any is active, so a mixed selection enables
    ''' both.
    ''' </summary>
    Private Sub UsersListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UsersListView.SelectedIndexChanged
        ' Imposta attivazione pulsanti

        Dim SingleSelection As Boolean = UsersListView.SelectedIndices.Count = 1
        Dim OneSelectedAtLeast As Boolean = UsersListView.SelectedIndices.Count > 0

        Dim AtLeastOneActive As Boolean = False
        Dim AtLeastOneUnactive As Boolean = False

        For Each LVI As ListViewItem In UsersListView.SelectedItems
            If CType(LVI.Tag, DBUserInfo).Active Then
                AtLeastOneActive = True
            Else
                AtLeastOneUnactive = True
            End If
        Next LVI

        UserRemoveToolStripButton.Enabled = OneSelectedAtLeast
        UserEditToolStripButton.Enabled = SingleSelection

        ImpronteToolStripMenuItem.Enabled = OneSelectedAtLeast
        MemorizzaDaLettoreUSBToolStripMenuItem.Enabled = SingleSelection
        EliminaImpronteToolStripMenuItem.Enabled = OneSelectedAtLeast

        AttivaToolStripMenuItem.Enabled = AtLeastOneUnactive
        DisattivaToolStripMenuItem.Enabled = AtLeastOneActive

    End Sub

    ''' <summary>
    ''' Reads the first selected row; the edit button is enabled only with exactly one row selected.
    ''' On OK the old row and the dialog's original user are removed, and the edited user is added
    ''' as a new row, which is then selected and scrolled into view.
    ''' </summary>
    Private Sub UserEditToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserEditToolStripButton.Click

        Dim LVI As ListViewItem = UsersListView.SelectedItems(0)

        Dim U As DBUserInfo = CType(LVI.Tag, DBUserInfo)

        Try
            Using UserDialog As New UserDialog(AllUsers, U)

                If UserDialog.ShowDialog(MainModule.MainFrm) = DialogResult.OK Then
                    LVI.Remove()
                    AllUsers.Remove(UserDialog.OriginalUser)

                    U = UserDialog.SelectedUser
                    AllUsers.Add(U)

                    LVI = CreateLVI(U)
                    UsersListView.Items.Add(LVI)
                    LVI.Selected = True
                    UsersListView.EnsureVisible(LVI.Index)
                End If
            End Using

        Catch appEx As ApplicationException
            MessageBox.Show(appEx.Message, String.Format(Lang.ErrorDeletingUserFormat, If(U IsNot Nothing, U.ToString, "")), MessageBoxButtons.OK, MessageBoxIcon.Warning)

        Catch ex As Exception
            ElabEx(ex, String.Format(Lang.ErrorDeletingUserFormat, If(U IsNot Nothing, U.ToString, "")))

        End Try

    End Sub

    ''' <summary>
    ''' Keeps the context menu edit item enabled in step with the toolbar edit button.
    ''' </summary>
    Private Sub UserEditToolStripButton_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UserEditToolStripButton.EnabledChanged
        ModificaToolStripMenuItem.Enabled = UserEditToolStripButton.Enabled
    End Sub

    ''' <summary>
    ''' Keeps the context menu delete item enabled in step with the toolbar delete button.
    ''' </summary>
    Private Sub UserRemoveToolStripButton_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UserRemoveToolStripButton.EnabledChanged
        EliminaToolStripMenuItem.Enabled = UserRemoveToolStripButton.Enabled
    End Sub

    ''' <summary>
    ''' Menu items forward to the toolbar buttons, so each action is coded only once.
    ''' </summary>
    Private Sub NuovoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuovoToolStripMenuItem.Click
        UserAddToolStripButton.PerformClick()
    End Sub

    Private Sub ModificaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModificaToolStripMenuItem.Click
        UserEditToolStripButton.PerformClick()
    End Sub

    Private Sub EliminaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EliminaToolStripMenuItem.Click
        UserRemoveToolStripButton.PerformClick()
    End Sub

    ''' <summary>
    ''' Sending an empty list asks for confirmation first. The devices dialog opens with every
    ''' device checked, and the users are sent only to the devices left checked when it closes with
    ''' OK.
    ''' </summary>
    Private Sub UpdateDevicesToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateDevicesToolStripButton.Click
        Try
            ' Carico lista utenti da inviare
            If (If(UsersListView.VirtualMode, UsersListView.VirtualListSize, UsersListView.Items.Count) = 0 _
                AndAlso MessageBox.Show(Lang.SendEmptyUsersConfirm_Text, Lang.SendEmptyUsersConfirm_Title, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK) Then Exit Sub

            ' Carico terminali attivi
            Dim DestTermList As ZTermList

            Using DeviceSelectForm As New WinForms.ZLib.DevicesDialog(Terms.GetActiveDevices(TriState.False, TriState.True), Lang.SelectDevices,
                                                                Lang.SelectDevicesToSendUsersTo, True, True, WinForms.ZLib.DevicesDialog.PreferredNetworkProtocolEnum.Default)
                ' Checkbox
                DeviceSelectForm.CheckAll()

                If DeviceSelectForm.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
                DestTermList = DeviceSelectForm.SelectedDevices
            End Using

            ' Invio utenti
            Functions.InviaUtenti(False, False, DestTermList)

        Catch ex As Exception
            ElabEx(ex, Lang.ErrorSendingUsers)

        Finally
            DM.CloseConnection()
        End Try
    End Sub

    ''' <summary>
    ''' Changing the active/inactive view re-filters the cached list, unless the panel is filling
    ''' its combos itself.
    ''' </summary>
    Private Sub ShowToolStripComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ShowToolStripComboBox.SelectedIndexChanged
        If Not Loading Then RefreshData()
    End Sub

    ''' <summary>
    ''' One handler serves both menu items. The clicked item decides the new `Active` value: True
    ''' for activate and False for deactivate.
    ''' </summary>
    Private Sub AttivaToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AttivaToolStripMenuItem.Click, DisattivaToolStripMenuItem.Click
        Dim LVI As ListViewItem
        Dim U As DBUserInfo
        Dim Status As Boolean = sender Is AttivaToolStripMenuItem

        Try
            ' All saves share one transaction. After a failure the users are reloaded from the database.
            DM.CreateTransaction()

            For Each LVI In UsersListView.SelectedItems
                U = CType(LVI.Tag, DBUserInfo)
                U.Active = Status
                U.Save()
                ' Refreshing the row here updates its icon and color right away, before the
                ' commit.
                UpdateLVI(LVI, U)
            Next LVI

            DM.CommitTransaction()

        Catch ex As Exception
            DM.RollBackTransaction()
            ElabEx(ex, Lang.ErrorActivatingDeactivatingUsers)
            ' A full reload throws away the in-memory `Active` values already changed before the
            ' failure.
            RefreshData(True)

        Finally
            DM.CloseConnection()
        End Try
    End Sub

    ''' <summary>
    ''' The timer runs out after typing stops. It restores the normal box color and applies the text
    ''' filter.
    ''' </summary>
    Private Sub FilterTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles FilterTimer.Tick
        FilterTimer.Enabled = False
        FilterToolStripTextBox.BackColor = SystemColors.Window
        RefreshData()
    End Sub

    ''' <summary>
    ''' Enter applies the filter at once instead of waiting for the timer.
    ''' </summary>
    Private Sub FilterToolStripTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FilterToolStripTextBox.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                e.Handled = True
                FilterTimer_Tick(FilterTimer, New EventArgs)
        End Select
    End Sub

    ''' <summary>
    ''' Each key press turns the box yellow and restarts the timer, because turning it off and on
    ''' resets the countdown. The filter therefore runs only after a pause in typing.
    ''' </summary>
    Private Sub FilterToolStripTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FilterToolStripTextBox.TextChanged
        FilterToolStripTextBox.BackColor = Color.Yellow
        FilterTimer.Enabled = False
        FilterTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Imports users from one chosen device. Each device user is matched to a stored user by code
    ''' and is created, updated or left alone, and the outcome is written to a report. The saves
    ''' share one transaction, committed only after the whole loop. The report is logged and shown
    ''' in a text dialog on success and on failure, but not when the user cancels first.
    ''' </summary>
    Private Sub ReceiveUsersFromDeviceToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReceiveUsersFromDeviceToolStripButton.Click
        Dim Result As ConnectResult
        Dim Res As DialogResult
        Dim T As ZTerm = Nothing
        Dim Report As New StringBuilder
        Dim AllScuolaUsers As DBUsersList
        Dim FoundBaseUser As DBUserInfo
        Dim TotalUsers As Integer
        Dim TotalCreated As Integer
        Dim TotalUpdated As Integer
        Dim ImportingUser As UserInfo = Nothing

        Try
            ' Acquisizione utenti
            Res = MessageBox.Show(Lang.ReceiveUsersConfirm_Text, Lang.ReceiveUsersConfirm_Title, MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            If Res <> Windows.Forms.DialogResult.OK Then Exit Sub

            Using DeviceSelectForm As New WinForms.ZLib.DevicesDialog(Terms.GetActiveDevices(TriState.False, TriState.True), Lang.ReceiveUsersDialog_Title,
                                                                      Lang.ReceiveUsersDialog_Text, False, True, WinForms.ZLib.DevicesDialog.PreferredNetworkProtocolEnum.Default)
                If DeviceSelectForm.ShowDialog(MainModule.MainFrm) = DialogResult.OK Then
                    T = DeviceSelectForm.SelectedDevice
                End If
            End Using

            If T Is Nothing Then Exit Sub

            Using WaitDlg As New WinForms.Dialogs.WaitDialog(MainModule.MainFrm)
                With WaitDlg
                    ' ----------] COLLEGAMENTO [----------
                    Report.AppendLine(String.Format(Lang.ReceivingUsersFromDeviceFormat, T.StandardName))

                    .Show()
                    ' The first phase has four steps (connect, read the database, read users, read
                    ' fingerprints) on a scale of 8.
                    .ProgressMax = 8

                    .Status = Lang.Connecting
                    Result = T.Connect(0)
                    If Result <> ConnectResult.OK Then Throw New ZTermConnectException(T, Result)
                    .ProgressIncrease()

                    ' ----------] LEGGO UTENTI [----------
                    .Status = Lang.ReadingUsersFromDB
                    AllScuolaUsers = DB.GetAllUsers
                    ' The transaction starts only after the stored users are read, and covers
                    ' every save in the comparison loop.
                    DM.CreateTransaction()
                    .ProgressIncrease()

                    .Status = Lang.ReceivingUsers
                    T.ReadUsers()
                    TotalUsers = T.Users.Count

                    ' The user count leaves out the first PW admin user found, since the loop
                    ' stops there.
                    For Each TU As UserInfo In T.Users
                        If TU.IsPWAdminUser Then
                            ' Rimuovo utente amministratore interno
                            TotalUsers -= 1
                            Exit For
                        End If
                    Next

                    ' ----------] LEGGO IMPRONTE [----------
                    Report.AppendLine(String.Format(Lang.UsersFoundInDeviceFormat, TotalUsers))
                    .ProgressIncrease()

                    If T.FingerprintSensorAvailable Then
                        .Status = Lang.ReceivingFingerprints
                        T.ReadFingerprints()
                        Report.AppendLine(String.Format(Lang.FoundFingerprintsInDeviceFormat, T.Fingerprints.Count))
                    Else
                        Report.AppendLine(Lang.DeviceDoesntSupportFingerprints)
                    End If
                    .ProgressIncrease()

                    ' The bar is rescaled so it starts half full and the comparison loop fills the
                    ' rest. With 50 device users, for example, the maximum becomes 100, the bar
                    ' starts at 50, and it reaches 100 after the 50 increments below.
                    .ProgressMax = T.Users.Count * 2
                    .Progress = T.Users.Count

                    .Status = Lang.ComparingUsers
                    Dim UserNameMaxLength As Integer = T.UserNameMaxLength
                    For Each TU As UserInfo In T.Users
                        If Not TU.IsPWAdminUser Then
                            ' Remembers the user being processed, so an error report can name it.
                            ImportingUser = TU
                            '-> Importazione
                            ' 1) Cerco utente base col medesimo codice. Se non c'è lo creo
                            FoundBaseUser = AllScuolaUsers.GetByCode(TU.Code, Nothing)

                            If FoundBaseUser Is Nothing Then
                                ' *** Creazione ***
                                FoundBaseUser = DBUserInfo.GetFromTermUser(TU, False)
                                FoundBaseUser.Save()
                                TotalCreated += 1
                                Report.AppendLine(String.Format(Lang.NewUserImportedFromDeviceFormat, TU.ToString(True)))

                            ElseIf Not FoundBaseUser.CompareTo(TU, True, UserNameMaxLength) Then  ' 2) Come sopra, ma dati diversi. Li aggiorno
                                ' *** Modifica ***
                                FoundBaseUser.ImportDataFrom(TU, True)
                                FoundBaseUser.Save()
                                TotalUpdated += 1
                                Report.AppendLine(String.Format(Lang.DifferentUserUpdatedFromDeviceFormat, TU.ToString(True)))

                            Else
                                ' Utente già memorizzato in ZENMEFEN
                                Report.AppendLine(String.Format(Lang.UserIdenticalNotModifiedFormat, TU.ToString(True)))
                            End If
                        End If

                        ' Admin users are skipped but still advance the bar, so it ends full.
                        .ProgressIncrease()
                    Next TU


                End With
            End Using


            ' ----------] RIEPILOGO [----------
            Report.AppendLine()
            Report.AppendLine("=======================================================================")
            Report.AppendLine(String.Format(Lang.UsersReceiveSummaryFormat, TotalUsers, TotalCreated, TotalUpdated))


            ' ---------- FINE ---------
            AddLog(EventType.Info, T, "Utenti acquisiti da terminale. Segue log operazione:")
            AddLog(EventType.Info, Report.ToString)

            ' The commit comes after the report is logged, and the list is then reread so it shows
            ' the imported users.
            DM.CommitTransaction()
            RefreshData(True)

        Catch ex As Exception
            ' Everything saved in this import is rolled back, and the report ends with the failing
            ' user and the exception details.
            DM.RollBackTransaction()

            Report.AppendLine()
            Report.AppendLine("=======================================================================")
            Report.AppendLine(String.Format(Lang.UsersReceiveErrorFormat, If(ImportingUser IsNot Nothing, ImportingUser.ToString(True), "")))
            Report.AppendLine(Lang.ErrorDetails.ToUpper & ":")
            Report.AppendLine(SHA.ExceptionToString(ex))

            Report.AppendLine()
            Report.AppendLine("==========================")
            Report.AppendLine("== " & Lang.CancelledOperation.ToUpper & " ==")
            Report.AppendLine("==========================")


            AddLog(EventType.Info, T, "Errore acquisizione utenti da terminale. Segue log operazione:")
            AddLog(EventType.Info, Report.ToString)

        Finally
            DM.CloseConnection()

        End Try

        ' Stampo riassunto
        Using dlg As New WinForms.Dialogs.TextDialog(Report.ToString, Lang.UsersReceiveSummary_Title, True)
            dlg.ShowDialog(MainModule.MainFrm)
        End Using

    End Sub

    ''' <summary>
    ''' After a confirmation that gives the count when several users are selected, clears the
    ''' fingerprints of every selected user in one transaction. Each row is redrawn, which sets its
    ''' fingerprint count cell to "-".
    ''' </summary>
    Private Sub EliminaImpronteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EliminaImpronteToolStripMenuItem.Click
        Dim LVI As ListViewItem
        Dim U As DBUserInfo
        Dim RES As DialogResult
        RES = MessageBox.Show(If(UsersListView.SelectedItems.Count = 1, Lang.UserFingerprintsDeleteConfirm_Text, String.Format(Lang.UsersFingerprintsDeleteConfirm_TextFormat, UsersListView.SelectedItems.Count)), Lang.DeleteFingerprints, MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        If RES <> Windows.Forms.DialogResult.OK Then Exit Sub

        Try
            DM.CreateTransaction()

            For Each LVI In UsersListView.SelectedItems
                U = CType(LVI.Tag, DBUserInfo)
                U.Fingerprints.Clear()
                U.Save()
                UpdateLVI(LVI, U)
            Next LVI

            DM.CommitTransaction()

        Catch ex As Exception
            DM.RollBackTransaction()
            ElabEx(ex, Lang.DeleteFingerprints)
            ' A reload after the rollback restores the fingerprint lists already cleared in
            ' memory.
            RefreshData(True)

        Finally
            DM.CloseConnection()
        End Try
    End Sub

    ''' <summary>
    ''' Captures fingerprints from a USB reader for the single selected user. The user is saved only
    ''' if the enroll dialog changed the fingerprint list, but the row is refreshed either way.
    ''' </summary>
    Private Sub MemorizzaDaLettoreUSBToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MemorizzaDaLettoreUSBToolStripMenuItem.Click
        Try
            Dim LVI As ListViewItem = UsersListView.SelectedItems(0)
            Dim U As DBUserInfo = CType(LVI.Tag, DBUserInfo)

            Using FE As New FingerEnroll(U)
                FE.ShowDialog(Me)
                If U.Fingerprints.Changed Then U.Save()
                UpdateLVI(LVI, U)
            End Using

        Catch ex As Exception
            FriendlyException.Show(ex, Lang.ErrorStoringFingerprintsFromUSBReader)
        End Try
    End Sub

    ''' <summary>
    ''' Exports the list view as shown, with the current filters and sort.
    ''' </summary>
    Private Sub CSVExportToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CSVExportToolStripButton.Click
        Data.Export.Std(UsersListView, ParentForm, Lang.ExportUsersList, String.Format(Lang.UsersOfFormat, Custom.SoftwareName))
    End Sub

    ''' <summary>
    ''' After the groups dialog closes, the filter combo is rebuilt and the run-time group menu
    ''' items are removed and disposed, so the next opening of the submenu rebuilds them. The users
    ''' are then reread from the database, because group data on the users may have changed.
    ''' </summary>
    Private Sub GroupsToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GroupsToolStripButton.Click
        Using UGD As New UsersGroupsDialog(Groups)
            UGD.ShowDialog(ParentForm)
        End Using

        ' Aggiorno gruppi
        ReloadGroups()
        For Each OldMI As ToolStripMenuItem In GroupsMenuItems
            ImpostaGruppoToolStripMenuItem.DropDownItems.Remove(OldMI)
            OldMI.Dispose()
        Next
        GroupsMenuItems.Clear()
        GroupsMenuWasCreated = False
        RefreshData(True)
    End Sub

    ''' <summary>
    ''' Changing the group filter re-filters the cached list, unless the panel is filling the combo
    ''' itself.
    ''' </summary>
    Private Sub GroupsToolStripComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles GroupsToolStripComboBox.SelectedIndexChanged
        If Not Loading Then RefreshData()
    End Sub


    ''' <summary>
    ''' Used by the "none" item and by each run-time group item, whose Tag holds the group ID. A
    ''' missing Tag means group 0, which is written as NULL. All selected users change in one
    ''' UPDATE. For example, users 3 and 7 moved to group 2 give "UPDATE [Users] SET [Group] = 2
    ''' WHERE ID IN (3, 7)".
    ''' </summary>
    Private Sub SetGroupToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SetGroupNoneToolStripMenuItem.Click
        Dim Group As Object = CType(sender, ToolStripMenuItem).Tag
        If Group Is Nothing Then Group = 0

        Dim U As DBUserInfo
        Dim Qsb As New StringBuilder
        Dim IsFirst As Boolean = True

        Try
            Qsb.Append("UPDATE [Users] SET [Group] = {0} WHERE ID IN (")

            For Each LVI As ListViewItem In UsersListView.SelectedItems
                U = CType(LVI.Tag, DBUserInfo)

                ' Aggiorno query
                If Not IsFirst Then
                    Qsb.Append(", ")
                End If
                Qsb.Append(U.ID)
                If IsFirst Then
                    IsFirst = False
                End If

                ' Aggiorno scheda utente
                If Group = 0 Then
                    U.Group = Nothing
                Else
                    U.Group = AllUsers.Groups(CInt(Group))
                End If
            Next LVI
            Qsb.Append(")")

            ' Aggiorno DB
            DM.Execute(String.Format(Qsb.ToString, If(Group = 0, "NULL", CStr(Group))))

            ' Refresh
            RefreshData()

        Catch ex As Exception
            ElabEx(ex, Lang.ErrorSettingUsersGroup)

        Finally
            DM.CloseConnection()
        End Try


    End Sub

    Private Sub ImpostaGruppoToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles ImpostaGruppoToolStripMenuItem.DropDownOpening
        Dim MI As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim SubMI As ToolStripMenuItem

        ' The submenu is filled only at the first opening, from AllUsers.Groups. Later openings
        ' reuse those items until the groups dialog is used.
        If GroupsMenuWasCreated Then Exit Sub

        ' Modifica
        For Each UGI As UsersGroupInfo In AllUsers.Groups
            SubMI = New ToolStripMenuItem(UGI.Code & " " & UGI.Name) With {.Tag = UGI.ID}
            MI.DropDownItems.Add(SubMI)
            GroupsMenuItems.Add(SubMI)

            ' Each run-time item shares the click handler with the "none" item and is tracked in
            ' `GroupsMenuItems`, so the groups button can remove it later.
            AddHandler SubMI.Click, AddressOf SetGroupToolStripMenuItem_Click
        Next
        GroupsMenuWasCreated = True

    End Sub

    Private Sub ImportToolStripButton_Click(sender As Object, e As EventArgs) Handles ImportToolStripButton.Click
        Try
            Throw New ArgumentNullException("Library", Lang.DummyErrorText)


        Catch ex As Exception
            ElabEx(ex, Lang.ErrorImportingUsers)

        End Try
    End Sub

    ''' <summary>
    ''' The completion message is shown only when the upload function reports success, and the
    ''' connection is closed in every case.
    ''' </summary>
    Private Sub CaricaSuPendriveToolStripButton_Click(sender As Object, e As EventArgs) Handles CaricaSuPendriveToolStripButton.Click
        Try
            If Functions.USBUploadAnagrafica() Then
                MessageBox.Show(Lang.PendriveStoreUsersEnd_Text, Lang.PendriveStoreUsersEnd_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            ElabEx(ex, Lang.PendriveStoreUsersError)

        Finally
            DM.CloseConnection()

        End Try
    End Sub

End Class
