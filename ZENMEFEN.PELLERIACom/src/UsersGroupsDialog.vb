' Shows the user groups stored in the database in a list view and lets the user add, edit or
' delete them. On load it registers the toolbars and form placement, then RefreshData fills the
' list and stores each group object in its item's Tag. Add and edit open UsersGroupEditDialog and
' reload only when it returns OK. Delete removes each selected group by ID and then reloads. The
' context menu items and double-click forward to the toolbar buttons.
Imports ZENMEFEN.ZLib.Settings
Imports ZENMEFEN.Base
Imports ZENMEFEN.AppSettings

Partial Public Class UsersGroupsDialog

#Region "Oggetti globali"

    ''' <summary>
    ''' Replaced on every RefreshData, so a list given to the constructor only lasts until the form
    ''' loads.
    ''' </summary>
    Private Groups As UsersGroupsList

#End Region

#Region "Costruttore"

    Public Sub New(Optional Groups As UsersGroupsList = Nothing)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Groups IsNot Nothing Then _
            Me.Groups = Groups

    End Sub

#End Region

#Region "ListView"

    Private Sub UsersGroupsListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles UsersGroupsListView.SelectedIndexChanged

        ' Edit needs exactly one item because it reads SelectedItems(0), while delete accepts any
        ' number. With three items selected, delete is enabled and edit is not.
        Dim HasSelection As Boolean = (UsersGroupsListView.SelectedItems.Count >= 1)
        Dim SelectedOne As Boolean = (UsersGroupsListView.SelectedItems.Count = 1)

        EditToolStripButton.Enabled = SelectedOne
        ModificaToolStripMenuItem.Enabled = SelectedOne
        DeleteToolStripButton.Enabled = HasSelection
        EliminaToolStripMenuItem.Enabled = HasSelection

    End Sub

#End Region

#Region "Caricamento dinamico"

    Private Sub UsersGroupsDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Carica gruppi ToolStrip
        UI.RegisterToolStrips(MainToolStripContainer.TopToolStripPanel, 16)
        ' Posizionamento form
        Call UI.SetFormInScreen(Me)
        ' Stato Form
        Call UI.RegisterForm(Me)
        Call RefreshData()
    End Sub

    Sub RefreshData()
        Try
            ' If loading throws, Clear is never reached and the list view keeps its previous
            ' items.
            Me.Groups = DB.LoadUsersGroups()
            UsersGroupsListView.Items.Clear()
            For Each GroupInfo As UsersGroupInfo In Groups
                ' The columns are code, name and terms description. Tag keeps the group object so
                ' edit and delete can read it back without looking it up again.
                Dim NewItem As New ListViewItem(New String() {GroupInfo.Code, GroupInfo.Name, GroupInfo.TermsDescription}) With {.Tag = GroupInfo}
                UsersGroupsListView.Items.Add(NewItem)
            Next
        Catch ex As Exception
            ElabEx(ex, "Errore caricamento gruppi utenti")
        Finally
            ' Runs whether the load succeeds or fails, so the connection is closed either way.
            DM.CloseConnection()
        End Try
    End Sub

#End Region

#Region "CRUD Button"

    Private Sub AddToolStripButton_Click(sender As Object, e As EventArgs) Handles AddToolStripButton.Click
        Try
            ' The list reloads only on OK, so cancelling leaves the view as it was.
            Using GroupDialog As New UsersGroupEditDialog(Me.Groups)
                If GroupDialog.ShowDialog(Me) = DialogResult.OK Then RefreshData()
            End Using
        Catch ex As Exception
            ElabEx(ex, "Errore aggiunta gruppo utenti")
        End Try
    End Sub

    Private Sub EditToolStripButton_Click(sender As Object, e As EventArgs) Handles EditToolStripButton.Click
        Try
            ' Relies on the single-selection rule that enables this button; any failure here goes
            ' to ElabEx.
            Dim Group As UsersGroupInfo = UsersGroupsListView.SelectedItems(0).Tag
            Using GroupDialog As New UsersGroupEditDialog(Me.Groups, Group)
                If GroupDialog.ShowDialog(Me) = DialogResult.OK Then RefreshData()
            End Using
        Catch ex As Exception
            ElabEx(ex, "Errore aggiunta gruppo utenti")
        End Try
    End Sub

    Private Sub DeleteToolStripButton_Click(sender As Object, e As EventArgs) Handles DeleteToolStripButton.Click
        Try
            ' Any answer other than OK leaves without deleting anything.
            If MessageBox.Show(Me, "Attenzione! Eliminando i gruppi i dipendenti che ne fanno eventualmente parte verranno disassociati ed inviati a tutti i terminali. Sei certo di voler procedere?", "Eliminare i gruppi selezionati?", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> DialogResult.OK Then Exit Sub
            For Each Item As ListViewItem In UsersGroupsListView.SelectedItems
                ' Groups are deleted one at a time. If one delete throws, the earlier ones stay
                ' deleted and RefreshData is skipped.
                DB.DeleteUsersGroup(DirectCast(Item.Tag, UsersGroupInfo).ID)
            Next
            RefreshData()
        Catch ex As Exception
            ElabEx(ex, "Errore cancellazione gruppi")
        End Try
    End Sub

#End Region

#Region "Menu a comparsa"

    Private Sub AggiungiToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AggiungiToolStripMenuItem.Click
        AddToolStripButton.PerformClick()
    End Sub

    Private Sub ModificaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ModificaToolStripMenuItem.Click
        EditToolStripButton.PerformClick()
    End Sub

    Private Sub EliminaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EliminaToolStripMenuItem.Click
        DeleteToolStripButton.PerformClick()
    End Sub

    Private Sub UsersGroupsListView_DoubleClick(sender As Object, e As EventArgs) Handles UsersGroupsListView.DoubleClick
        ' Double-click opens the editor only when exactly one item is selected, the same rule that
        ' enables the edit button.
        If EditToolStripButton.Enabled Then EditToolStripButton.PerformClick()
    End Sub

#End Region

End Class
