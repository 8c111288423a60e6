' Lets an operator create a new user or edit an existing one, checking the entered values against
' the full user list before saving. One constructor starts from a blank active user with a
' generated code. The other fills the controls from an existing user and edits the object returned
' by its Clone. The OK handler validates, copies the controls into SelectedUser and calls Save.
' The web password and permissions are written back only when their control's Tag has been set to
' mark a change, and the Loading flag keeps constructor-time check events from setting that mark.
Imports ZENMEFEN.ZLib

Public Class UserDialog
	Public AllUsers As DBUsersList
	''' <summary>
	''' Nothing when creating a user; otherwise the user passed to the edit constructor, also handed
	''' to each GetBy lookup in ValidateFields together with the value being checked.
	''' </summary>
	Public OriginalUser As DBUserInfo
    ''' <summary>
    ''' The object that the controls are copied into and saved; the fingerprint buttons change its
    ''' Fingerprints directly, outside the OK path.
    ''' </summary>
    Public SelectedUser As DBUserInfo
	Public IsNew As Boolean
	''' <summary>
	''' Holds the password status as currently shown in the dialog, which may differ from the saved
	''' one after a reset; only RefreshWebAccessStatus reads it.
	''' </summary>
	Public CurrentWebPasswordStatus As WebPasswordStatusEnum = WebPasswordStatusEnum.NotSet
	''' <summary>
	''' Stays True until a constructor finishes, so the ItemCheck events raised while permissions
	''' are loaded neither tag the list as changed nor queue a status refresh.
	''' </summary>
	Private Loading As Boolean = True

	''' <summary>
	''' The Byte ID of each permission item is used as the index into Perms when loading and saving.
	''' RefreshWebAccessStatus reads item 0 by position as the access permission, so this order must
	''' be kept.
	''' </summary>
	Private Sub Init()
		TypeComboBox.Items.Add(New IDText(Of UserPrivileges)(UserPrivileges.User, "Utente"))
		TypeComboBox.Items.Add(New IDText(Of UserPrivileges)(UserPrivileges.Administrator, "Amministratore"))

		With WebPermissionsCheckedListBox.Items
			.Add(New IDText(Of Byte)(0, "Accesso"))
			.Add(New IDText(Of Byte)(1, "Cartellino"))
			.Add(New IDText(Of Byte)(2, "Timbratura"))
			.Add(New IDText(Of Byte)(3, "Presenti"))
		End With
	End Sub

	''' <summary>
	''' Rebuilds the list from scratch with an ID 0 entry meaning no group. That entry matches the
	''' GID &gt; 0 test in OKBtn_Click and the 0 used for a user without a group.
	''' </summary>
	Private Sub RefreshGroups()
		GroupComboBox.Items.Clear()
		GroupComboBox.Items.Add(New IDText(Of Integer)(0, "- nessuno -"))
		For Each Group In AllUsers.Groups
			GroupComboBox.Items.Add(New IDText(Of Integer)(Group.ID, Group.Name))
		Next
	End Sub

	Public Sub New(ByVal AllUsers As DBUsersList)

		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
        IsNew = True
		Me.AllUsers = AllUsers
		Init()
        ' SelectedUser must exist before RefreshFingerprintsInfo, which reads its Fingerprints.
        SelectedUser = New DBUserInfo With {.Active = True}

		' Valori iniziali dei campi
        CodeTextBox.Text = AllUsers.GetNewCode
        TypeComboBox.SelectedIndex = 0

		RefreshFingerprintsInfo()

		' Only a placeholder: the Tag stays Nothing, so this text is never saved unless the
		' password is reset.
		WebPasswordTextBox.Text = "(non impostata)"
		RefreshGroups()
        RefreshWebAccessStatus()

		RefreshGroups()
		GroupComboBox.SelectedIndex = 0

		' Cleared last, after every control has its starting value.
		Loading = False
	End Sub

	Public Sub New(ByVal AllUsers As DBUsersList, ByVal User As DBUserInfo)

		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
        IsNew = False
		Me.AllUsers = AllUsers
		Init()
        OriginalUser = User
        ' Edits go to the clone, so OriginalUser keeps its values if the dialog is cancelled.
        SelectedUser = CType(OriginalUser.Clone, DBUserInfo)

        ' Valori iniziali dei campi
        CodeTextBox.Text = User.Code
        NameTextBox.Text = User.Name
        SurnameTextBox.Text = User.Surname
        ' An RFID of 0 is shown as empty, mirroring OKBtn_Click, which saves empty text as 0.
        RFIDTextBox.Text = If(User.RFID > 0, User.RFID.ToString, "")
        PasswordTextBox.Text = If(User.Password, "")
        TypeComboBox.SelectedIndex = IDText(Of UserPrivileges).FindIndexByID(TypeComboBox, User.Type, -1)
        ActiveCheckBox.Checked = User.Active
        ExportCodeTextBox.Text = User.ExportCode

		RefreshGroups()
        GroupComboBox.SelectedIndex = IDText(Of Integer).FindIndexByID(GroupComboBox, If(User.Group IsNot Nothing, User.Group.ID, 0), -1)
		If GroupComboBox.SelectedIndex = -1 Then GroupComboBox.SelectedIndex = 0

		' A plain-text password is shown as stored, an encrypted one only as a placeholder; any
		' other status throws and the dialog is never built.
		Select Case User.WebPasswordStatus
			Case WebPasswordStatusEnum.NotSet
				WebPasswordTextBox.Text = "(non impostata)"
			Case WebPasswordStatusEnum.PlainText
				WebPasswordTextBox.Text = User.EncryptedPassword
			Case WebPasswordStatusEnum.Encrypted
				WebPasswordTextBox.Text = "(impostata)"
			Case Else
				Throw New ArgumentException("Stato password " & User.WebPasswordStatus.ToString & " non previsto")
		End Select
		CurrentWebPasswordStatus = User.WebPasswordStatus
		' These SetItemChecked calls raise ItemCheck, which returns at once because Loading is
		' still True.
		For i As Integer = 0 To WebPermissionsCheckedListBox.Items.Count - 1
			Dim Permission As IDText(Of Byte) = CType(WebPermissionsCheckedListBox.Items(i), IDText(Of Byte))
			WebPermissionsCheckedListBox.SetItemChecked(i, User.Perms(Permission.ID))
		Next

		If User.WebLastAccess IsNot Nothing AndAlso User.WebLastAccessIP IsNot Nothing Then
			Dim UserIP As String
			Select Case User.WebLastAccessIP
				Case "127.0.0.1", "::1"
					UserIP = "localhost"
				Case Else
					UserIP = User.WebLastAccessIP
			End Select

			LastAccessLabel.Text = String.Format("{0} da {1}", User.WebLastAccess, UserIP)
		Else
			LastAccessLabel.Text = "nessun accesso"
		End If

        RefreshFingerprintsInfo()
        RefreshWebAccessStatus()

        Loading = False
    End Sub

	Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
		DialogResult = Windows.Forms.DialogResult.Cancel
	End Sub

	''' <summary>
	''' Esegue la validazione dei campi
	''' </summary>
	''' <returns>True se la validazione va a buon fine</returns>
	Private Function ValidateFields() As Boolean
		Dim Ok As Boolean
		Dim Usr As DBUserInfo

		' Every field is checked even after a failure, so all error icons appear together; Ok only
		' ever goes from True to False.
		Ok = True
		If CodeTextBox.Text.Trim = "" Then
			ErrorProvider.SetError(CodeTextBox, "Campo richiesto")
			Ok = False
		Else
			' The trimmed code is looked up in AllUsers; a match sets an error naming the user who
			' holds it.
			Usr = AllUsers.GetByCode(CodeTextBox.Text.Trim, OriginalUser)
			If Usr IsNot Nothing Then
				ErrorProvider.SetError(CodeTextBox, "Codice già in uso da " & Usr.Surname & " " & Usr.Name)
				Ok = False
			Else
				ErrorProvider.SetError(CodeTextBox, String.Empty)
			End If
		End If

		' The text is parsed as Decimal so that values outside the ULong range are caught here and
		' not by an overflow in CULng. For example, "0" and "-5" fail the range test, and so does
		' 18446744073709551616, one above ULong.MaxValue.
		If RFIDTextBox.Text.Trim <> "" Then
			Dim RFID As Decimal
			If IsNumeric(RFIDTextBox.Text.Trim) Then
				RFID = CDec(RFIDTextBox.Text)
				If RFID > 0 AndAlso RFID <= ULong.MaxValue Then
					Usr = AllUsers.GetByRFID(CULng(RFID), OriginalUser)
					If Usr IsNot Nothing Then
						ErrorProvider.SetError(RFIDTextBox, "Codice RFID già in uso da " & Usr.Surname & " " & Usr.Name)
						Ok = False
					Else
						ErrorProvider.SetError(RFIDTextBox, String.Empty)
					End If
				Else
					ErrorProvider.SetError(RFIDTextBox, "Il codice RFID non può essere negativo o superiore a " & ULong.MaxValue)
					Ok = False
				End If
			Else
				ErrorProvider.SetError(RFIDTextBox, "Il codice RFID deve essere numerico")
				Ok = False
			End If
		Else
			ErrorProvider.SetError(RFIDTextBox, String.Empty)
		End If

		' Controllo che non esista già un utente con questo nome e cognome
		If NameTextBox.Text.Trim <> "" OrElse SurnameTextBox.Text.Trim <> "" Then
			Dim U As DBUserInfo = AllUsers.GetByNameSurname(NameTextBox.Text.Trim, SurnameTextBox.Text.Trim, OriginalUser)
			If U IsNot Nothing Then
				If MessageBox.Show( _
						"Un utente con lo stesso nome e cognome esiste già con codice " & U.Code & _
						". Sei certo di voler aggiungere un utente omonimo?", _
						"Aggiungi utente omonimo?", MessageBoxButtons.OKCancel, _
						MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK Then
					Ok = False
				End If
			End If
		End If

		Return Ok
	End Function

	''' <summary>
	''' Any exception, including one from Save, goes to ElabEx and leaves DialogResult unset, so the
	''' dialog stays open for another try.
	''' </summary>
	Private Sub OKBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBtn.Click
		Try
			If Not ValidateFields() Then Return

			With SelectedUser
                .Code = CodeTextBox.Text.Trim
                .Name = NameTextBox.Text.Trim
                .Surname = SurnameTextBox.Text.Trim
                ' ValidateFields has already required this text to be numeric and between 1 and
                ' ULong.MaxValue when it is not empty.
                .RFID = If(RFIDTextBox.Text.Trim <> "", CULng(RFIDTextBox.Text.Trim), 0)
				' An empty password is saved as Nothing and not as an empty string.
				.Password = If(PasswordTextBox.Text.Trim <> "", PasswordTextBox.Text.Trim, Nothing)
				.Type = IDText(Of UserPrivileges).GetSelectedID(TypeComboBox, .Type)
				.Active = ActiveCheckBox.Checked
				.ExportCode = If(ExportCodeTextBox.Text.Trim = "", Nothing, ExportCodeTextBox.Text.Trim)

				' 0 means "- nessuno -" or no selection; any other ID is used to look the group up
				' in AllUsers.Groups.
				Dim GID As Integer = IDText(Of Integer).GetSelectedID(GroupComboBox, 0)
				If GID > 0 Then
					.Group = AllUsers.Groups(GID)
				Else
					.Group = Nothing
				End If

                ' The Tag is set only by WebPasswordResetButton_Click, so the text box content is
                ' written only after a reset and never from the placeholders.
                If WebPasswordTextBox.Tag IsNot Nothing Then
                    .EncryptedPassword = WebPasswordTextBox.Text
                End If

                ' The Tag is set by the ItemCheck handler after loading, so Perms is rewritten
                ' only if a box was toggled.
                If WebPermissionsCheckedListBox.Tag IsNot Nothing Then
                    For i As Integer = 0 To WebPermissionsCheckedListBox.Items.Count - 1
                        Dim Permission As IDText(Of Byte) = CType(WebPermissionsCheckedListBox.Items(i), IDText(Of Byte))
                        .Perms(Permission.ID) = WebPermissionsCheckedListBox.GetItemChecked(i)
                    Next
                End If

				.Save()

                ' An ID still 0 after Save counts as a failed save; the exception goes to ElabEx
                ' and the dialog does not close.
                If .ID = 0 Then Throw New ApplicationException("Utente non salvato correttamente")
			End With

			DialogResult = Windows.Forms.DialogResult.OK
		Catch ex As Exception
			ElabEx(ex, "Errore salvataggio modifiche utente")
		End Try
	End Sub

	''' <summary>
	''' Activated fires every time the form regains focus; the Static flag moves focus to the name
	''' only the first time.
	''' </summary>
	Private Sub UserDialog_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
		Static FirstTime As Boolean = True
		If FirstTime Then
			NameTextBox.Focus()
			FirstTime = False
		End If
	End Sub

	Private Sub UserDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
		Call UI.RegisterControl(Me.FingerprintEnrollButton, My.Resources.Fingerprint32)
		Call UI.RegisterControl(Me.DeleteFingerprintsButton, My.Resources.NoAction32)

		Call UI.RegisterControl(Me.CancelBtn, My.Resources.Cancel64)
		Call UI.RegisterControl(Me.OKBtn, My.Resources.Spunta64)

		Call UI.RegisterControl(Me.ReceiveFromDeviceButton, My.Resources.ArrowDown32)
		Me.ReceiveFromDeviceButton.Height = Me.RFIDTextBox.Height

		Call UI.SetFormInScreen(Me)
		Call UI.RegisterForm(Me)

        ' Index 1 is the second tab page, removed along with the enroll button when advanced
        ' controls are off.
        If Not Config.ShowAdvancedControls Then
            Me.FingerprintEnrollButton.Visible = False
            Me.Tabs.TabPages.RemoveAt(1)
        End If

        Me.MainTableLayoutPanel.SetColumnSpan(Me.RFIDTextBox, 2)

        Me.NameTextBox.Focus()
    End Sub

    ''' <summary>
    ''' Only digits and Backspace can be typed. A code set from code, such as an existing user's
    ''' code, is not filtered here, so LostFocus checks it again.
    ''' </summary>
    Private Sub CodeTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CodeTextBox.KeyPress
        If e.KeyChar < "0"c OrElse e.KeyChar > "9"c Then
            If e.KeyChar <> ControlChars.Back Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub CodeTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CodeTextBox.LostFocus
        ' Se il campo codice non è numerico, avvisa che l'utente non potrà timbrare da tastiera
        If CodeTextBox.Text.Trim <> "" Then
            If IsNumeric(CodeTextBox.Text) Then
                WarningProvider.SetError(CodeTextBox, String.Empty)
            Else
                WarningProvider.SetError(CodeTextBox, "L'utente non potrà timbrare da tastiera: codice non numerico")
            End If
        Else
            WarningProvider.SetError(CodeTextBox, String.Empty)
        End If
    End Sub

    ''' <summary>
    ''' The web username always mirrors the code; CodeTextBox changes are also handled by
    ''' Fields_TextChanged.
    ''' </summary>
    Private Sub Code_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CodeTextBox.TextChanged
        Dim TB As TextBox = CType(sender, TextBox)
        Me.WebUsernameTextBox.Text = TB.Text
    End Sub

    ''' <summary>
    ''' Any edit clears that field's validation error until the next OK.
    ''' </summary>
    Private Sub Fields_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasswordTextBox.TextChanged, SurnameTextBox.TextChanged, NameTextBox.TextChanged, RFIDTextBox.TextChanged, CodeTextBox.TextChanged
        Dim TB As TextBox = CType(sender, TextBox)
        ErrorProvider.SetError(TB, String.Empty)
    End Sub

    Sub RefreshFingerprintsInfo()
        If SelectedUser.Fingerprints.Count = 0 Then
            FingerprintsLabel.Text = "Questo utente non ha impronte associate"
        Else
            FingerprintsLabel.Text = String.Format("Questo utente ha {0} impronte associate", SelectedUser.Fingerprints.Count)
        End If
    End Sub

    ''' <summary>
    ''' At most 10 fingerprints per user. The Finally block updates the count label even when
    ''' enrollment throws.
    ''' </summary>
    Private Sub FingerprintEnrollButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FingerprintEnrollButton.Click
        Try
            If SelectedUser.Fingerprints.Count < 10 Then
                Using FE As New FingerEnroll(SelectedUser)
					Call FE.ShowDialog(Me)
                End Using
            Else
                MessageBox.Show("Non è possibile acquisire più di 10 impronte per utente.", "Numero massimo impronte", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            ElabEx(ex, "Errore memorizzazione impronte da lettore USB")
        Finally
            RefreshFingerprintsInfo()
        End Try
    End Sub

    ''' <summary>
    ''' Clears the fingerprint collection of SelectedUser in memory.
    ''' </summary>
    Private Sub DeleteFingerprintsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteFingerprintsButton.Click
        If MessageBox.Show("Sei certo di voler eliminare tutte le impronte associate a questo utente?", "Elimina impronte associate", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
            Try
                SelectedUser.Fingerprints.Clear()
            Catch ex As Exception
                ElabEx(ex, "Errore cancellazione impronte")
            Finally
                RefreshFingerprintsInfo()
            End Try
        End If
    End Sub

    Private Sub ReceiveFromDeviceButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReceiveFromDeviceButton.Click
        Try
            Using RFIDReadDlg As New ReadRFIDFromDeviceDialog
                If RFIDReadDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    ' The code read from the device is only shown here; it is validated like typed
                    ' text when OK is pressed.
                    RFIDTextBox.Text = CStr(RFIDReadDlg.CodeRead)
                End If
            End Using
        Catch ex As Exception
            ElabEx(ex, "Errore acquisizione RFID da terminale")
        End Try
    End Sub

    ''' <summary>
    ''' The new random password stays visible in the box. The Tag marks it for saving, and the
    ''' status becomes PlainText, which lifts the "not set" block on web access.
    ''' </summary>
    Private Sub WebPasswordResetButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebPasswordResetButton.Click
        If MessageBox.Show("Attenzione! La password sarà reimpostata con una password casuale (qui visibile) che l'utente potrà utilizzare per il primo accesso ma dovrà subito cambiarla." & _
                           " Sei sicuro di voler proseguire?", "Reimpostazione password utente", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
            WebPasswordTextBox.Text = RandomPassword()
            WebPasswordTextBox.Tag = "CHANGED"
            CurrentWebPasswordStatus = WebPasswordStatusEnum.PlainText
            Call RefreshWebAccessStatus()
        End If
    End Sub

	Private Sub WebPermissionsCheckedListBox_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles WebPermissionsCheckedListBox.ItemCheck
		If Loading Then Exit Sub

		' ItemCheck fires before the checked state changes, so the refresh is queued with
		' BeginInvoke and runs after the change, when GetItemChecked(0) returns the new value.
		Me.BeginInvoke(RefreshWebAccessStatusMarshaller)
		WebPermissionsCheckedListBox.Tag = "CHANGED"
	End Sub

	Private RefreshWebAccessStatusMarshaller As New RefreshWebAccessStatusDelegate(AddressOf RefreshWebAccessStatus)

	''' <summary>
	''' The password is checked first, so a user with no password and access checked shows "Password
	''' non impostata". Only a set password plus a checked access item gives the green label and the
	''' "Smartphone" tab icon; otherwise the label is red and the icon is "SmartphoneCancel".
	''' </summary>
	Private Sub RefreshWebAccessStatus()
		Dim Ok As Boolean = True

		If CurrentWebPasswordStatus = WebPasswordStatusEnum.NotSet Then
			WebStatusLabel.Text = "Password non impostata"
			Ok = False
		End If

		If Ok AndAlso Not WebPermissionsCheckedListBox.GetItemChecked(0) Then
			WebStatusLabel.Text = "Permesso accesso negato"
			Ok = False
		End If

		If Ok Then
			WebStatusLabel.Text = "l'utente può accedere"
			WebStatusLabel.ForeColor = Color.FromArgb(0, 160, 0)
            Me.SmartphoneTabPage.ImageKey = "Smartphone"
		Else
			WebStatusLabel.ForeColor = Color.FromArgb(160, 0, 0)
            Me.SmartphoneTabPage.ImageKey = "SmartphoneCancel"
        End If
	End Sub

	''' <summary>
	''' A parameterless signature matching RefreshWebAccessStatus, so it can be passed to
	''' BeginInvoke.
	''' </summary>
	Private Delegate Sub RefreshWebAccessStatusDelegate()
End Class
