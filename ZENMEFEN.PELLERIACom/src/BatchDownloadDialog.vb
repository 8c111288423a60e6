''' <summary>
''' Lets the user pick a download batch from a virtual-mode ListView that pages rows from the
''' DownloadBatches table. RefreshBatches sets VirtualListSize from a COUNT query. CacheVirtualItems
''' then loads the requested window with LIMIT into CacheItems, and RetrieveVirtualItem serves rows
''' from that cache. OK and NoSelection store the result in SelectedItem before closing with
''' DialogResult.OK, so callers should read SelectedItem only after that result.
''' </summary>
Public Class BatchDownloadDialog
    ''' <summary>
    ''' When the no-selection button is used, the ID is 0 and the text is empty.
    ''' </summary>
    Public SelectedItem As IDText(Of Integer)

    ''' <summary>
    ''' Parte fissa della query
    ''' </summary>
    Private Const QueryBase As String = "FROM DownloadBatches"

    ''' <summary>
    ''' Sezione ORDER BY della query che carica i dati
    ''' </summary>
    Private QueryOrderBy As String = "DateTime DESC"

    ''' <summary>
    ''' Sezione WHERE della query che carica i dati
    ''' </summary>
    Private QueryWhere As String = ""

    ''' <summary>
    ''' Valore da inserire nella clausola LIMIT della query di caricamento
    ''' </summary>
    Private Const QueryLimit As String = "LIMIT {0}, {1}"

    ''' <summary>
    ''' Indice di partenza del primo elemento in cache
    ''' </summary>
    Private CacheItemsFirstIndex As Integer = 0

    ''' <summary>
    ''' Cache oggetti della listview.
    ''' In genere contiene il VirtualListSize della listview stessa, ma non è detto.
    ''' L'indice [0] rappresenta il primo elemento visualizzato dell'ultima richiesta fatta.
    ''' </summary>
    Private CacheItems As New List(Of ListViewItem)

    ''' <summary>
    ''' Font grassetto condiviso dagli elementi della listview
    ''' </summary>
    Private BoldFont As Font

    Public Sub New(ShowNoSelectionButton As Boolean, Optional NoSelectionButtonText As String = "nessuno")
        InitializeComponent()
        NoSelectionButton.Visible = ShowNoSelectionButton
        NoSelectionButton.Text = NoSelectionButtonText
    End Sub

    Private Sub CancelBtn_Click(sender As Object, e As EventArgs) Handles CancelBtn.Click
        DialogResult = DialogResult.Cancel
    End Sub

    Private Sub OKBtn_Click(sender As Object, e As EventArgs) Handles OKBtn.Click
        ' Only the first selected index is used. OKBtn is enabled only while SelectedIndices has
        ' at least one entry, and double-click goes through OKBtn.
        Dim Idx As Integer = DownloadBatchesListView.SelectedIndices(0)
        Dim R As DataRow = DirectCast(DownloadBatchesListView.Items(Idx).Tag, DataRow)
        ' Placeholder items built by RetrieveVirtualItem carry no Tag. For those, the row is
        ' fetched with LIMIT Idx, 1 using the same WHERE and ORDER BY, so the offset matches the
        ' list position.
        If R Is Nothing Then
            For Each Row As DataRow In DM.GetDataTable(GetQuery(Idx, 1)).Rows
                R = Row
            Next
            ' If the query returns no row, the dialog stays open and SelectedItem is unchanged.
            If R Is Nothing Then Exit Sub
        End If

        SelectedItem = New IDText(Of Integer)(CInt(R("ID")), GetBatchDescr(CInt(R("ID")), CDate(R("DateTime")), CBool(R("IsAuto"))))
        DialogResult = DialogResult.OK
    End Sub

    Private Sub NoSelectionButton_Click(sender As Object, e As EventArgs) Handles NoSelectionButton.Click
        SelectedItem = New IDText(Of Integer)(0, "")
        DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Aggiorna l'elenco dei batches
    ''' </summary>
    Public Sub RefreshBatches()
        Try
            ' The count uses the same QueryWhere as GetQuery, so every virtual index from 0 to
            ' count-1 maps to a row.
            DownloadBatchesListView.VirtualListSize = CInt(DM.ExecuteScalar(GetCountQuery(), 0))
            DownloadBatchesListView.Refresh()
        Catch ex As Exception
            ElabEx(ex, "Errore caricamento download batches in lista virtuale")
        End Try
    End Sub

    Private Function GetListViewItem(DR As DataRow) As ListViewItem
        Dim Res As New ListViewItem(New String() {CInt(DR("ID")).ToString("N0"),
                                                   CDate(DR("DateTime")).ToString(),
                                                   CStr(IsNull(DR("OKDevices"), "")),
                                                   CStr(IsNull(DR("KODevices"), "")),
                                                   CInt(DR("TimbCount")).ToString("N0"),
                                                   CStr(DR("Description")), If(CBool(DR("IsAuto")), "Auto", "Manuale")})
        ' The bold font is created once, shared by all items, and disposed when the form is
        ' disposed.
        If CInt(DR("TimbCount")) > 0 Then
            If BoldFont Is Nothing Then BoldFont = New Font(DownloadBatchesListView.Font, FontStyle.Bold)
            Res.Font = BoldFont
        End If
        ' The IsNull check comes first because CStr on DBNull throws. Rows are marked red only
        ' when KODevices is non-empty.
        If Not DR.IsNull("KODevices") Then
            If CStr(DR("KODevices")).Length > 0 Then
                Res.ForeColor = Color.Red
            End If
        End If
        Res.Tag = DR

        Return Res
    End Function

    ''' <summary>
    ''' Restituisce la query di estrazione batch
    ''' </summary>
    ''' <param name="StartIndex">indice di partenza</param>
    ''' <param name="MaxRecords">numero di record</param>
    Private Function GetQuery(StartIndex As Integer, MaxRecords As Integer) As String
        ' With an empty QueryWhere, GetQuery(40, 20) gives "SELECT * FROM DownloadBatches  ORDER
        ' BY DateTime DESC LIMIT 40, 20;". That is offset 40 and count 20, and the fixed ordering
        ' keeps pages consistent.
        Return "SELECT * " & QueryBase & " " & QueryWhere & " " & If(QueryOrderBy.Length > 0, "ORDER BY " & QueryOrderBy, "") & " " & String.Format(QueryLimit, StartIndex, MaxRecords) & ";"
    End Function

    ''' <summary>
    ''' Restituisce la query di estrazione del numero dei batch
    ''' </summary>
    Private Function GetCountQuery() As String
        Return "SELECT COUNT(*) AS Num " & QueryBase & " " & QueryWhere & ";"
    End Function

    Private Sub DownloadBatchesListView_CacheVirtualItems(sender As Object, e As CacheVirtualItemsEventArgs) Handles DownloadBatchesListView.CacheVirtualItems
        ' For example, StartIndex 40 and EndIndex 59 fetch 20 rows; a later ItemIndex 45 then maps
        ' to cache position 5.
        CacheItemsFirstIndex = e.StartIndex

        Try
            ' The cache is cleared first, so a failed load leaves it empty. The error is only
            ' logged, and RetrieveVirtualItem then returns blank items.
            CacheItems.Clear()

            'Carico la cache
            For Each R As DataRow In DM.GetDataTable(GetQuery(e.StartIndex, e.EndIndex - e.StartIndex + 1)).Rows
                CacheItems.Add(GetListViewItem(R))
            Next
        Catch ex As Exception
            AddLog(EventType.Error, "Errore DownloadBatchesListView_CacheVirtualItems(e.StartIndex = " & e.StartIndex & ", e.EndIndex = " & e.EndIndex & ")", ex)
        End Try
    End Sub

    Private Sub DownloadBatchesListView_DoubleClick(sender As Object, e As EventArgs) Handles DownloadBatchesListView.DoubleClick
        If OKBtn.Enabled Then
            OKBtn.PerformClick()
        End If
    End Sub

    Private Sub DownloadBatchesListView_RetrieveVirtualItem(sender As Object, e As RetrieveVirtualItemEventArgs) Handles DownloadBatchesListView.RetrieveVirtualItem
        Dim Pos As Integer = e.ItemIndex - CacheItemsFirstIndex

        ' Indexes outside the cached window get an empty item without a Tag instead of triggering
        ' a query here.
        If CacheItems.Count = 0 OrElse Pos < 0 OrElse Pos >= CacheItems.Count Then
            e.Item = New ListViewItem(New String() {"", "", "", "", "", ""})
        Else
            Dim LVI As ListViewItem = CacheItems(Pos)

            e.Item = LVI
        End If
    End Sub

    Private Sub DownloadBatchesListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DownloadBatchesListView.SelectedIndexChanged
        OKBtn.Enabled = DownloadBatchesListView.SelectedIndices.Count > 0
    End Sub

    Private Sub BatchDownloadDialog_Load(sender As Object, e As EventArgs) Handles Me.Load
        RegisterControl(OKBtn, My.Resources.Spunta64)
        RegisterControl(CancelBtn, My.Resources.Cancel64)
        RegisterControl(NoSelectionButton, My.Resources.NoAction48)
        SetFormInScreen(Me)
        RegisterForm(Me)

        ' Runs after the buttons and form are registered, so the list is filled on first display.
        RefreshBatches()
    End Sub

    Private Sub BatchDownloadDialog_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If BoldFont IsNot Nothing Then BoldFont.Dispose()
    End Sub
End Class
