' Shows the months stored in the database and the months stored as archive files in two lists, and
' lets the user archive, restore or delete them. On load it registers the buttons and form with
' UI, then RefreshMonths fills both lists from Archive. Each row keeps its ArchiveInfo in Tag, and
' the action handlers read it back from the selected rows. Selection changes enable the matching
' button and menu item together.
Imports System.Windows.Forms
Imports ZENMEFEN.Data
Imports System.IO

Public Class ArchiviazioneDialog
    Private Sub ArchiviazioneDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        UI.RegisterControl(DBExportButton, My.Resources.ArrowRight32)
        UI.RegisterControl(DBImportButton, My.Resources.ArrowLeft32)

        UI.SetFormInScreen(Me)
        UI.RegisterForm(Me)

        RefreshMonths()
    End Sub
    ''' <summary>
    ''' Builds a two-column row: the description, and the count formatted with group separators, so
    ''' 12345 shows as "12,345" or "12.345" depending on culture. Archive rows get "Warning" when
    ''' IsCorruptedLength is set and "File" otherwise; database rows always get "DB".
    ''' </summary>
    Private Function GetLVI(Item As ArchiveInfo, IsFile As Boolean) As ListViewItem
        GetLVI = New ListViewItem(New String() {Item.Description, Item.TimbCount.ToString("N0")})
        GetLVI.Tag = Item
        If IsFile Then
            If Item.IsCorruptedLength Then
                GetLVI.ImageKey = "Warning"
            Else
                GetLVI.ImageKey = "File"
            End If
        Else
            GetLVI.ImageKey = "DB"
        End If
    End Function
    ''' <summary>
    ''' Clears and rebuilds both lists, so it can be called again after any change. On an exception
    ''' the error goes to ElabEx, and the lists may be left only partly filled.
    ''' </summary>
    Private Sub RefreshMonths()
        Try
            DBListView.Items.Clear()
            For Each Item As ArchiveInfo In Archive.GetDatabaseMonths()
                DBListView.Items.Add(GetLVI(Item, False))
            Next
            ArchiveListView.Items.Clear()
            For Each Item As ArchiveInfo In Archive.GetArchivedMonths()
                ArchiveListView.Items.Add(GetLVI(Item, True))
            Next
        Catch ex As Exception
            ElabEx(ex, "Errore caricamento mesi presenti / archiviati")
        End Try
    End Sub


    ''' <summary>
    ''' The button and its menu item share one enabled state, so only a non-empty selection can
    ''' start an archive.
    ''' </summary>
    Private Sub DBListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DBListView.SelectedIndexChanged
        DBExportButton.Enabled = DBListView.SelectedIndices.Count > 0
        ArchiviaToolStripMenuItem.Enabled = DBExportButton.Enabled
    End Sub
    Private Sub ArchiveListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ArchiveListView.SelectedIndexChanged
        DBImportButton.Enabled = ArchiveListView.SelectedIndices.Count > 0
        RipristinaToolStripMenuItem.Enabled = DBImportButton.Enabled
    End Sub

    Private Sub DBExportButton_Click(sender As Object, e As EventArgs) Handles DBExportButton.Click
        Dim Monthes As New List(Of ArchiveInfo)
        Dim IsNow As Boolean
        For Each LVI As ListViewItem In DBListView.SelectedItems
            Dim Item As ArchiveInfo = LVI.Tag
            IsNow = Item.Month.Month = Now.Month AndAlso Item.Month.Year = Now.Year
            Monthes.Add(Item)
        Next
        ' The lists are reloaded afterwards to show the result.
        Archive.ExportMonths(Monthes.ToArray, False)
        RefreshMonths()

    End Sub

    Private Sub DBImportButton_Click(sender As Object, e As EventArgs) Handles DBImportButton.Click
        Dim Monthes As New List(Of ArchiveInfo)
        For Each LVI As ListViewItem In ArchiveListView.SelectedItems
            Monthes.Add(LVI.Tag)
        Next
        Archive.ImportMonths(Monthes.ToArray, False)
        RefreshMonths()
    End Sub

    Private Sub ArchiviaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ArchiviaToolStripMenuItem.Click
        ' The menu item reuses the button's handler. PerformClick raises nothing while the button
        ' is disabled.
        DBExportButton.PerformClick()
    End Sub

    Private Sub RipristinaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RipristinaToolStripMenuItem.Click
        DBImportButton.PerformClick()
    End Sub

    Private Sub EliminaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EliminaToolStripMenuItem.Click
        Dim Files As New List(Of ArchiveInfo)
        Dim CF As String = ""
        Try
            ' Both confirmations default to the cancel or no button, so pressing Enter never
            ' deletes anything. The text uses the singular form for one row and the plural form
            ' with the count otherwise.
            If MessageBox.Show(Me, If(ArchiveListView.SelectedItems.Count = 1, My.Resources.Lang.ArchiveDeleteConfirm_Text_Singular, String.Format(My.Resources.Lang.ArchiveDeleteConfirm_Text_Plural, ArchiveListView.SelectedItems.Count)), My.Resources.Lang.ArchiveDeleteConfirm_Title, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) <> DialogResult.OK Then Return
            If MessageBox.Show(Me, My.Resources.Lang.ArchiveDeleteSecondConfirm_Text, My.Resources.Lang.ArchiveDeleteSecondConfirm_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Return
            For Each Item As ListViewItem In ArchiveListView.SelectedItems
                ' CF names the file being deleted, so the error message can report it. It is reset
                ' after each delete, so a later failure in RefreshMonths reports no name. Files
                ' deleted before a failure stay deleted, and the loop stops at that failure.
                CF = CType(Item.Tag, ArchiveInfo).CompleteFilename
                File.Delete(CF)
                CF = ""
            Next
            RefreshMonths()
        Catch ex As Exception
            ElabEx(ex, String.Format(My.Resources.Lang.ArchiveDeleteError, CF))
        End Try
    End Sub
End Class
