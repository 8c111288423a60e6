' Base panel control hosted by the main form: it shows a title, exposes the tag of the main form's
' first selected list item as SelectedDevice, and relays closing and selection-change
' notifications to its handlers. OnClosing lets Closing handlers veto a close; OnClosed
' unregisters the panel's controls before raising Closed. OnPanelLoaded checks the main toolstrip
' button named by MainToolstripButtonName. The close label asks the main form to clear the panel
' and swaps its image on hover, press and leave.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports ZENMEFEN.ZLib

Public Class PanelBase
    Private pMainToolstripButtonName As String
    <Localizable(True)> <Category("Appearance")> <Browsable(True)> <Description("Titolo del pannello mostrato in alto")>
    Public Property Title As String
        Get
            Return PanelTitleLabel.Text
        End Get
        Set(value As String)
            PanelTitleLabel.Text = value
        End Set
    End Property
    <Localizable(False)> <Category("Design")> <Browsable(True)> <Description("Nome del controllo ToolStripButton nella ToolStrip principale che apre/chiude questo pannello")>
    Public Property MainToolstripButtonName As String
        Get
            Return pMainToolstripButtonName
        End Get
        Set(value As String)
            pMainToolstripButtonName = value
        End Set
    End Property
    Public Event SelectedDeviceChanged()
    Friend Sub OnSelectedDeviceChange()
        RaiseEvent SelectedDeviceChanged()
    End Sub
    <Browsable(False)>
    Protected ReadOnly Property SelectedDevice As ZTerm
        Get
            ' Yields Nothing when no item is selected; the Try also turns an
            ' ArgumentOutOfRangeException from the selected items collection into Nothing.
            If MainFrm.TermsListView.SelectedIndices.Count > 0 AndAlso MainFrm.TermsListView.SelectedIndices(0) > -1 Then
                Try
                    Return MainFrm.TermsListView.SelectedItems(0).Tag
                Catch ex As ArgumentOutOfRangeException
                    Return Nothing
                End Try
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public Event Closing(ByVal e As ZENMEFEN.EventArguments.CancellableEventArgs)
    ''' <summary>
    ''' Returns True unless a Closing handler set Cancel, so with no handlers attached the close
    ''' goes ahead.
    ''' </summary>
    Friend Function OnClosing() As Boolean
        Dim e As New ZENMEFEN.EventArguments.CancellableEventArgs
        RaiseEvent Closing(e)
        Return Not e.Cancel
    End Function
    Public Event Closed()
    Friend Sub OnClosed()
        If StartParams.Debug Then AddLog(EventType.Debug, Me.Name & ".OnClosed")
        UnregisterControlsRecursive(Me)
        RaiseEvent Closed()
    End Sub
    Public Sub OnPanelLoading()
        If StartParams.Debug Then AddLog(EventType.Debug, Me.Name & ".OnPanelLoading")
    End Sub
    Public Sub OnPanelLoaded()
        ' The type test is exact, so only a plain ToolStripButton gets checked; an unset name, an
        ' unknown key or any other item type leaves the toolstrip unchanged.
        If Not pMainToolstripButtonName Is Nothing AndAlso MainFrm.MainToolStrip.Items.ContainsKey(pMainToolstripButtonName) Then
            Dim tsbutton As ToolStripItem = MainFrm.MainToolStrip.Items(pMainToolstripButtonName)
            If tsbutton.GetType Is GetType(ToolStripButton) Then
                CType(tsbutton, ToolStripButton).Checked = True
            End If
        End If
    End Sub
    Private Sub CloseLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseLabel.Click
        MainFrm.ClearPanel()
    End Sub

    ''' <summary>
    ''' Handles MouseDown despite its name; Refresh repaints the pressed image at once.
    ''' </summary>
    Private Sub CloseLabel_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CloseLabel.MouseDown
        CloseLabel.Image = My.Resources.Close15Down
        CloseLabel.Refresh()
    End Sub

    Private Sub CloseLabel_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseLabel.MouseHover
        CloseLabel.Image = My.Resources.Close15Over
    End Sub

    Private Sub CloseLabel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseLabel.MouseLeave
        CloseLabel.Image = My.Resources.Close15
    End Sub
End Class
