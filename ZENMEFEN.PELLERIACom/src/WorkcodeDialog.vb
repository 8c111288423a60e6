''' <summary>
''' A dialog that edits a work code, either a new one built from a number or a clone of an existing
''' one, so the caller's object changes only through the returned WorkCode. LoadWK copies the fields
''' into the controls; OK validates the code and writes the trimmed code and description back before
''' closing with OK.
''' </summary>
Public Class WorkcodeDialog

    Public Sub New(NewWorkcode As Integer)

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        WK = New DBWorkCodeInfo(NewWorkcode, "", True)
        LoadWK()
    End Sub
    Public Sub New(WorkCode As DBWorkCodeInfo)

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        WK = DirectCast(WorkCode.Clone, DBWorkCodeInfo)
        LoadWK()
    End Sub
    ''' <summary>
    ''' Carica il workcode nel dialogo
    ''' </summary>
    Private Sub LoadWK()
        CodeTextBox.Text = WK.Code
        DescrTextBox.Text = WK.Description
        ActiveCheckBox.Checked = WK.Active
    End Sub
    ''' <summary>
    ''' Workcode
    ''' </summary>
    Private WK As DBWorkCodeInfo
    ReadOnly Property WorkCode() As DBWorkCodeInfo
        Get
            Return WK
        End Get
    End Property
    Private Sub CancelBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub OKBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OKBtn.Click
        'Valida dati
        Try
            ' On rejection the dialog stays open with the code selected so it can be retyped.
            If Not ZLib.WorkCodeInfo.CheckCode(CodeTextBox.Text) Then
                MessageBox.Show(Me, "Codice non valido. Deve essere numerico e compreso tra 0 e 99999999", "Campo non valido", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                CodeTextBox.SelectAll()
                CodeTextBox.Focus()
                Exit Sub
            End If

            With WK
                .Code = CodeTextBox.Text.Trim
                .Description = DescrTextBox.Text.Trim
            End With
            ' Setting DialogResult closes the modal dialog; on an exception it is never reached
            ' and the dialog stays open.
            DialogResult = Windows.Forms.DialogResult.OK

        Catch ex As Exception
            ElabEx(ex, "Errore validazione ordine di lavoro")
        End Try
    End Sub

    Private Sub CodeTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CodeTextBox.KeyPress
        ' Only digits and backspace (Chr(8)) reach the box; any other key is swallowed with a
        ' beep.
        If e.KeyChar < "0" OrElse e.KeyChar > "9" Then
            If e.KeyChar <> Chr(8) Then
                e.Handled = True
                Beep()
            End If
        End If
    End Sub

    Private Sub WorkcodeDialog_Load(sender As Object, e As EventArgs) Handles Me.Load
        UI.RegisterControl(OKBtn, My.Resources.Spunta64)
        UI.RegisterControl(CancelBtn, My.Resources.Cancel64)
        UI.RegisterControl(UserPictureBox, My.Resources.Elmetto128)
        UI.SetFormInScreen(Me)
        UI.RegisterForm(Me)

        ' Focus starts on the description, with its text selected so typing replaces it.
        DescrTextBox.SelectAll()
        DescrTextBox.Focus()

    End Sub
End Class
