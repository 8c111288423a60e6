' Edits and tests SQLite connection settings in a form, remembering used database files as
' DBConnectionInfo entries in the DBMRU list. Choosing or typing a known filename restores that
' file's read-only and password settings from its entry. Before parameters are saved, the current
' file's entry is moved to the front of the list with refreshed values. The connection string is
' rebuilt from the controls each time it is requested.
Namespace WinForms

Public Class SQLiteConnector

    Dim CurrentItem As DBConnectionInfo

    ''' <summary>
    ''' Builds, for example, 'Data Source=test.db;Read Only=True;' for a read-only file without a
    ''' password. A password is appended only for an encrypted database with non-empty password
    ''' text, encrypted through Crypt when EncryptPassword is True.
    ''' </summary>
    Private Function GetConnectionString(ByVal EncryptPassword As Boolean) As String
        Dim CS As New System.Text.StringBuilder

        CS.Append("Data Source=" & FilenameTextBox.Text & ";")
        If ReadOnlyCheckBox.Checked Then CS.Append("Read Only=True;")
        If CryptedDBCheckBox.Checked AndAlso PasswordTextBox.Text <> "" Then
            CS.Append("Password=" & If(EncryptPassword, Crypt.GetEncryptedString(PasswordTextBox.Text, "PWS", True), PasswordTextBox.Text) & ";")
        End If

        Return CS.ToString
    End Function

    Protected Overrides Function OnGetConnectionString(ByVal EncryptPassword As Boolean) As String
        Return GetConnectionString(EncryptPassword)
    End Function

    Protected Overrides Function OnGetProviderName() As String
        Return "SQLite"
    End Function

    Protected Overrides Sub OnSetConnectionString(ByVal ConnectionString As String)
        'Non fa nulla
    End Sub

    ''' <summary>
    ''' Shows the first entry, which is the most recently saved one.
    ''' </summary>
    Protected Overrides Sub OnParamsLoaded()
        If DBMRU.Count > 0 Then
            CurrentItem = DBMRU(0)
            FilenameTextBox.Text = DBMRU(0).GetValue("Filename", "")
        End If
    End Sub

    ''' <summary>
    ''' Keeps most-recent-first order: an existing entry found past index 0 is removed and
    ''' reinserted at 0, one already at index 0 stays there, and a new entry is inserted at 0. The
    ''' password is stored encrypted only when the database is encrypted, a password is typed and
    ''' storing is checked; otherwise any stored password is removed.
    ''' </summary>
    Protected Overrides Sub OnParamsBeforeSave()
        Dim Item As DBConnectionInfo

        If FilenameTextBox.Text <> "" Then
            'Save properties
            Item = DBMRU.FindItem("Filename", FilenameTextBox.Text)
            If Item IsNot Nothing Then
                If DBMRU.IndexOf(Item) > 0 Then DBMRU.Remove(Item)
            End If

            If Item Is Nothing Then Item = New DBConnectionInfo
            If Not DBMRU.Contains(Item) Then DBMRU.Insert(0, Item)

            Item.SetValue("Filename", FilenameTextBox.Text)
            Item.SetValue("ReadOnly", ReadOnlyCheckBox.Checked)
            If CryptedDBCheckBox.Checked AndAlso PasswordTextBox.Text <> "" AndAlso chkStorePassword.Checked Then
                Item.SetValue("Password", PasswordTextBox.Text, True)
            ElseIf Item.ContainsKey("Password") Then
                Item.Remove("Password")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns an empty string on success or the exception message on failure; the connection is
    ''' closed whenever the DataMaster was created.
    ''' </summary>
    Protected Overrides Function OnTestConnection() As String
        Dim MyMaster As DataMaster = Nothing

        Try
            MyMaster = New DataMaster(GetConnectionString(False), Data.DataMaster.DataProviderEnum.SQLite)
            MyMaster.InitConnection()
            MyMaster.Execute("SELECT 1;")
            Return ""
        Catch ex As Exception
            Return DataMaster.ExceptionMessage(ex)
        Finally
            If MyMaster IsNot Nothing Then MyMaster.CloseConnection()
        End Try
    End Function

    Private Sub FileBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileBrowseButton.Click
        If OpenDBDialog.ShowDialog = Windows.Forms.DialogResult.OK Then FilenameTextBox.Text = OpenDBDialog.FileName
    End Sub

    Private Sub CryptedDBCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CryptedDBCheckBox.CheckedChanged
        PasswordTextBox.Enabled = CryptedDBCheckBox.Checked
        chkStorePassword.Enabled = CryptedDBCheckBox.Checked
        ' Unchecking clears the password and the choice to store it, so neither can be saved.
        If Not CryptedDBCheckBox.Checked Then
            PasswordTextBox.Text = ""
            chkStorePassword.Checked = False
        End If
    End Sub

    Private Sub FilenameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilenameTextBox.TextChanged
        If FilenameTextBox.Text <> "" Then
            CurrentItem = DBMRU.FindItem("Filename", FilenameTextBox.Text)
            If CurrentItem IsNot Nothing Then
                ReadOnlyCheckBox.Checked = CurrentItem.GetBoolValue("ReadOnly", False)

                If CurrentItem.GetValue("Password", "") <> "" Then
                    CryptedDBCheckBox.Checked = True
                    chkStorePassword.Checked = True
                    PasswordTextBox.Text = CurrentItem.GetValue("Password", "")
                Else
                    ' For an entry without a password, this clears the password text through
                    ' CryptedDBCheckBox_CheckedChanged when the box changes state.
                    CryptedDBCheckBox.Checked = False
                End If

            End If
        End If
    End Sub
End Class

Public Class SQLiteConnectorDialog
    Inherits ConnectorDialogBase

    Friend Overrides Function OnCreateDialogEx() As ConnectorDialogExBase
        Return New SQLiteConnectorDialogEx
    End Function

End Class
End Namespace
