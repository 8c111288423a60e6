' Creates or edits a users group: its code, its name and the set of terminals it covers. Both
' constructors fill the terminal list from Terms.Devices and then tick it, from the group's saved
' terms or all of it when "all terminals" is chosen. OK builds the terms string, saves through DB,
' adds a new group to Groups and closes the dialog with OK.
Imports System.Text

Public Class UsersGroupEditDialog

    Public IsNew As Boolean
    Public Group As UsersGroupInfo
    Dim Groups As UsersGroupsList

    Public Sub New(Groups As UsersGroupsList)

        InitializeComponent()
        Me.Groups = Groups
        Me.IsNew = True
        ' A new group starts with a code from Groups.GetNewCode and a placeholder name that OK
        ' will refuse.
        Me.CodeTextBox.Text = Groups.GetNewCode()
        Me.NameTextBox.Text = "Nuovo gruppo"
        LoadTerms()
        SetTermsChecked()

    End Sub

    Public Sub New(Groups As UsersGroupsList, Group As UsersGroupInfo)

        InitializeComponent()
        Me.Groups = Groups
        Me.Group = Group
        Me.IsNew = False
        Me.CodeTextBox.Text = Group.Code
        Me.NameTextBox.Text = Group.Name
        LoadTerms()
        If Group.AllTerms Then
            Me.AllTermsRadioButton.Checked = True
        Else
            Me.SelectedRadioButton.Checked = True
        End If
        SetTermsChecked()

    End Sub

    Private Sub LoadTerms()

        TermsCheckedListBox.Items.Clear()
        For Each T As ZTerm In Terms.Devices
            ' Each item keeps its ZTerm as the ID; the label is the terminal's own name only when
            ' NameRequested is set and the name is not empty, otherwise StandardName.
            TermsCheckedListBox.Items.Add(New IDText(Of ZTerm)(T, If(T.NameRequested AndAlso T.Name <> "", T.Name, T.StandardName)))
        Next

    End Sub

    Private Sub SetTermsChecked()

        Dim I As Integer = 0
        Dim T As ZTerm

        For I = 0 To TermsCheckedListBox.Items.Count - 1
            T = CType(TermsCheckedListBox.Items.Item(I), IDText(Of ZTerm)).ID
            If AllTermsRadioButton.Checked Then
                TermsCheckedListBox.SetItemChecked(I, True)
            Else
                ' A new group has no Group yet, so in selected mode every item starts unchecked.
                TermsCheckedListBox.SetItemChecked(I, If(Group IsNot Nothing AndAlso ContainsID(Group.Terms, T.Info.ID), True, False))
            End If
        Next

    End Sub

    Private Sub CancelBtn_Click(sender As System.Object, e As System.EventArgs) Handles CancelBtn.Click

        DialogResult = System.Windows.Forms.DialogResult.Cancel

    End Sub

    ''' <summary>
    ''' Gives "ALL" in all-terminals mode, else the checked terminals' Info.IDs joined by commas,
    ''' e.g. IDs 3 and 7 give "3,7"; none checked gives an empty string.
    ''' </summary>
    Private ReadOnly Property TermsIDs As String
        Get

            If AllTermsRadioButton.Checked Then
                Return "ALL"
            Else
                Dim Sel As New StringBuilder
                For Each T As IDText(Of ZTerm) In TermsCheckedListBox.CheckedItems
                    If Sel.Length > 0 Then Sel.Append(",")
                    Sel.Append(T.ID.Info.ID)
                Next
                Return Sel.ToString
            End If

        End Get
    End Property

    Private Sub OKBtn_Click(sender As Object, e As EventArgs) Handles OKBtn.Click

        Try
            ' Trimming first means a name of only spaces becomes "" and is refused below.
            CodeTextBox.Text = CodeTextBox.Text.Trim
            NameTextBox.Text = NameTextBox.Text.Trim

            If Not Groups.IsCodeUnique(CodeTextBox.Text, Group) Then
                MessageBox.Show(Me, "Esiste già un gruppo con codice " & CodeTextBox.Text, "Codice duplicato", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Leaving early keeps the dialog open; the Finally block still runs.
                Exit Sub
            End If

            If NameTextBox.Text = "Nuovo gruppo" OrElse NameTextBox.Text = "" Then
                NameTextBox.Focus()
                MessageBox.Show(Me, "Non hai inserito un nome per questo gruppo", "Nome gruppo non inserito", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            If IsNew Then
                ' A new group gets ID 0 and joins Groups only after SaveUsersGroup returns without
                ' error.
                Group = New UsersGroupInfo(0, CodeTextBox.Text, NameTextBox.Text, TermsIDs)
            Else
                Group.Code = CodeTextBox.Text
                Group.Name = NameTextBox.Text
                Group.TermIDs = TermsIDs
            End If

            DB.SaveUsersGroup(Group)
            If IsNew Then Groups.Add(Group)

            DialogResult = System.Windows.Forms.DialogResult.OK

        Catch ex As Exception
            ' On error DialogResult is not set, so the dialog stays open for another try.
            ElabEx(ex, "Errore salvataggio gruppo utenti")
        Finally
            DM.CloseConnection()
        End Try

    End Sub

    Private Sub AllTermsRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles AllTermsRadioButton.CheckedChanged

        ' The list is locked and every item ticked, so it shows what "ALL" covers.
        TermsCheckedListBox.Enabled = False
        SetTermsChecked()

    End Sub

    Private Sub SelectedRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles SelectedRadioButton.CheckedChanged

        TermsCheckedListBox.Enabled = True
        ' Ticks are reloaded from Group, which drops any manual changes made earlier.
        SetTermsChecked()

    End Sub

    Private Sub TextBoxes_GotFocus(sender As Object, e As EventArgs) Handles NameTextBox.GotFocus, CodeTextBox.GotFocus
        ' Selecting all lets typing replace the placeholder at once.
        CType(sender, TextBox).SelectAll()
    End Sub

    Private Sub UsersGroupEditDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        UI.RegisterControl(OKBtn, My.Resources.Spunta64)
        UI.RegisterControl(CancelBtn, My.Resources.Cancel64)
        UI.SetFormInScreen(Me)
        UI.RegisterForm(Me)

    End Sub

End Class
