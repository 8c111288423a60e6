' Lists the terminals that can be polled, preselects the one last used for RFID reads, connects to
' whichever terminal is selected and waits for it to report a tag. Then it closes with OK, leaving
' the code in CodeRead. CurrentTerm is the single live connection shared by the selection handler,
' the read event and closing. Each new selection first releases the previous terminal. On close,
' the selected terminal's URI is saved to Config so the next Load can preselect it.
Imports ZENMEFEN.ZLib
Imports ZENMEFEN.WinForms.ZLib

Public Class ReadRFIDFromDeviceDialog
    ''' <summary>
    ''' Stays 0 unless a read arrives, so callers should use it only when the dialog returns OK.
    ''' </summary>
    Public CodeRead As UInt32 = 0

    ''' <summary>
    ''' Declared WithEvents, so assigning a terminal hooks RTRFIDRead and assigning Nothing unhooks
    ''' it.
    ''' </summary>
    Private WithEvents CurrentTerm As ZTerm

    Private Sub ReadRFIDFromDeviceDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim URI As String = Config.RFIDReceiveTermAddress

        UI.RegisterControl(OtherDeviceButton, My.Resources.OpenFolder32)
        UI.SetFormInScreen(Me)
        UI.RegisterForm(Me)

        Dim lvi_preset As ListViewItem = Nothing

        For Each Model As String In ZTerm.Models
            ' Images are keyed by model name, which lets AddLVI pass DeviceModel as the image key.
            TermImageList.Images.Add(Model, Utils.GetDeviceImage(Model, TermImageList.ImageSize.Width, Imaging.PixelFormat.Format32bppArgb))
        Next

        For Each Term As ZTerm In Terms.Devices

            ' Push terminals are left out of the list.
            If Term.Info.IsPush Then Continue For

            Dim lvi As ListViewItem = AddLVI(Term)

            ' An empty URI means no terminal is remembered, so nothing is preselected from the
            ' list.
            If URI <> "" AndAlso Term.URI = URI Then lvi_preset = lvi

        Next Term
        If Not lvi_preset Is Nothing Then
            TermListView.SelectedItems.Clear()
            lvi_preset.Selected = True
        ElseIf URI <> "" Then
            ' The remembered terminal is not among the known devices, so it is built from its URI
            ' and added even if unreachable, after a warning.
            Dim Term As ZTerm = ZTermFactory.Create(URI)
            Term.SynchroForm = Me
            If Not Term.ReadAllData(False, False, New String() {}) Then MessageBox.Show(Me, "Il terminale che hai utilizzato l'ultima volta per leggere i codici RFID non è raggiungibile in questo momento.", "Terminale non disponibile", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim lvi As ListViewItem = AddLVI(Term)
            lvi_preset = lvi
        End If
        ' Selecting the item raises SelectedIndexChanged, which does the actual connecting.
        If Not lvi_preset Is Nothing Then
            TermListView.SelectedItems.Clear()
            lvi_preset.Selected = True
        End If
    End Sub

    Public Function AddLVI(ByVal Term As ZTerm) As ListViewItem
        Dim lvi As New ListViewItem(Term.StandardName, Term.DeviceModel)
        lvi.Tag = Term
        TermListView.Items.Add(lvi)
        Return lvi
    End Function

    Private Sub CurrentTerm_RTRFIDRead(sender As Object, e As RFIDReadEventArgs) Handles CurrentTerm.RTRFIDRead
        ' Raised on the terminal's receive thread: the form is handled on its own thread.
        If InvokeRequired Then BeginInvoke(New RTRFIDReadEventHandler(AddressOf CurrentTerm_RTRFIDRead), sender, e) : Return
        ' Setting DialogResult below closes the modal form, which runs FormClosing and disconnects
        ' the terminal.
        PlaySound(SoundEnum.RFIDRead)
        InfoLabel.Text = "LETTO: " & e.RFIDCode & ", ATTENDERE..."
        WaitLabel.Visible = True
        ' Forces a repaint so the read code shows before the form closes.
        Refresh()
        CodeRead = e.RFIDCode
        DialogResult = DialogResult.OK
    End Sub

    Private Sub TermListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TermListView.SelectedIndexChanged
        WaitLabel.Visible = True
        Try
            ' The previous terminal is released first, so at most one terminal holds registered
            ' events.
            DisconnectCurrentTerm()

            If TermListView.SelectedItems.Count > 0 Then
                CurrentTerm = TermListView.SelectedItems(0).Tag
                ' The connection is opened before events are registered.
                CurrentTerm.Connect(0)
                CurrentTerm.RegisterEvents()
            End If

            InfoLabel.Text = If(CurrentTerm IsNot Nothing, "LEGGERE RFID SUL TERMINALE", "SELEZIONARE UN TERMINALE")
            InfoLabel.Image = If(CurrentTerm IsNot Nothing, My.Resources.LoadingAnimation, Nothing)


        Catch ex As Exception
            ElabEx(ex, "Errore comunicazione con il terminale " & If(CurrentTerm IsNot Nothing, CurrentTerm.StandardName, ""))
        Finally
            WaitLabel.Visible = False
        End Try
    End Sub

    Private Function GetDeviceList() As ZTermList
        Dim L As New ZTermList

        For Each lvi As ListViewItem In TermListView.Items
            L.Add(lvi.Tag)
        Next

        Return L

    End Function

    Private Sub OtherDeviceButton_Click(sender As Object, e As EventArgs) Handles OtherDeviceButton.Click
        Try
            Using DD As New DevicesDialog("Aggiungi terminale", "Seleziona un terminale da utilizzare per la lettura RFID", False, True, True, 0, GetDeviceList)
                If DD.ShowDialog = DialogResult.OK Then
                    ' Selecting the added item connects to it through SelectedIndexChanged.
                    Dim lvi As ListViewItem = AddLVI(DD.SelectedDevice)
                    TermListView.SelectedItems.Clear()
                    lvi.Selected = True
                End If
            End Using
        Catch ex As Exception
            ElabEx(ex, "Errore aggiunta altro terminale")
        End Try
    End Sub

    Private Sub ReadRFIDFromDeviceDialog_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Static Closing As Boolean = False
        If Not Closing Then 'questo giro serve a fare in modo che vengano esegu, nel gestore stesso, solo le operazioni qui sotto, durante il primo giro, perchè se vado ad eseguire il disconnect dentro il form.closing, questo viene eseguito due volte e il codice va in errore nel secondo giro (che non è in foreground)
            Closing = True
            OtherDeviceButton.Enabled = False
            If TermListView.SelectedItems.Count > 0 Then
                Dim TermPreset As ZTerm = TermListView.SelectedItems(0).Tag
                ' The URI is saved only when an item is selected; otherwise the previously stored
                ' address is kept.
                Config.RFIDReceiveTermAddress = TermPreset.URI
            End If
            DisconnectCurrentTerm()
        End If
    End Sub

    Private Sub DisconnectCurrentTerm()
        Try
            If CurrentTerm IsNot Nothing Then
                CurrentTerm.UnregisterEvents()
                CurrentTerm.Disconnect(False)
                ' The field is cleared only after a successful disconnect, so the error message
                ' can still name the terminal.
                CurrentTerm = Nothing
            End If
        Catch ex As Exception
            ElabEx(ex, "Errore disconnessione con il terminale " & If(CurrentTerm IsNot Nothing, CurrentTerm.StandardName, ""))
        End Try
    End Sub

End Class
