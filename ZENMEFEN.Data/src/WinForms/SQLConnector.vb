' A settings panel for building and testing a SQL Server connection string from a server name,
' authentication mode, credentials and default database, with a most-recently-used server list
' kept in DBMRU. Loading fills the server combo from DBMRU and selects the first entry, whose
' stored settings are then copied into the other controls. Before saving, the current values are
' written back to that entry, which is moved to the front of DBMRU. A BackgroundWorker can
' enumerate network instances without blocking the form, and the database list is queried live
' whenever its combo gets focus.
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Text
Imports System.Collections.Specialized

Namespace WinForms
Public Class SQLConnector

    ''' <summary>
    ''' MRU entry for the selected server, or Nothing when the typed or selected name is not in
    ''' DBMRU; the authentication handler reads stored credentials from it.
    ''' </summary>
    Private CurrentItem As DBConnectionInfo
    Private Discovered As Boolean = False

    ''' <summary>
    ''' Index 0 is integrated security and index 1 is SQL login, matching the cases in
    ''' GetConnectionString.
    ''' </summary>
    Private Sub cmbAuthentication_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) _
                                    Handles cmbAuthentication.SelectedIndexChanged
        Select Case DirectCast(sender, ComboBox).SelectedIndex

            Case 0
                txtUsername.Enabled = False
                txtPassword.Enabled = False
                chkStorePassword.Enabled = False
                chkStorePassword.Checked = False

                If Not Me.DesignMode Then
                    ' The field is disabled here, so it only shows which Windows identity will
                    ' connect.
                    txtUsername.Text = My.User.CurrentPrincipal.Identity.Name
                    txtPassword.Text = ""
                End If

            Case 1
                txtUsername.Enabled = True
                txtPassword.Enabled = True
                chkStorePassword.Enabled = True

                If Not Me.DesignMode Then
                    txtUsername.Text = If(CurrentItem Is Nothing, "", CurrentItem.GetValue("Username", ""))
                    txtPassword.Text = If(CurrentItem Is Nothing, "", CurrentItem.GetValue("Password", ""))
                    ' The store-password box ends up checked only when a saved password is
                    ' non-empty.
                    chkStorePassword.Checked = (txtPassword.Text <> "")
                End If

        End Select
    End Sub

    ''' <summary>
    ''' With integrated security, a server "SRV\INST" and no database, the result is "Data
    ''' Source=SRV\INST;Integrated Security=true;Connect Timeout=10;".
    ''' </summary>
    Private Function GetConnectionString(ByVal EncryptPassword As Boolean, ByVal IncludeDefaultDB As Boolean, _
                                         Optional ByVal TimeoutSec As Int16 = 10) As String
        Dim Ret As New StringBuilder

        Ret.Append("Data Source=" & cmbServerName.Text & ";")
        Select Case cmbAuthentication.SelectedIndex
            Case 0
                Ret.Append("Integrated Security=true;")

            Case 1
                Ret.Append("Integrated Security=false;")
                Ret.Append("User ID=" & txtUsername.Text & ";")
                Ret.Append("Password=" & _
                            If(EncryptPassword, _
                               Crypt.GetEncryptedString(txtPassword.Text, "PWS", True), _
                               txtPassword.Text) & ";")
        End Select

        ' Initial Catalog is omitted when the database combo is empty, so the server's default
        ' database applies.
        If IncludeDefaultDB AndAlso cmbDefaultDatabase.Text <> "" Then _
            Ret.Append("Initial Catalog=" & cmbDefaultDatabase.Text & ";")

        Ret.AppendFormat("Connect Timeout={0};", TimeoutSec)

        Return Ret.ToString
    End Function

    Protected Overrides Function OnTestConnection() As String
        Dim TmpStr As String = ""

        ' An empty return means success, and any other text is the error to show.
        If DoTestConnection(False, TmpStr) Then
            Return ""
        Else
            Return TmpStr
        End If
    End Function

    Protected Function DoTestConnection(ByVal SpecifyInitialCatalog As Boolean, ByRef ErrorMsg As String) As Boolean
        Dim TestConnection As New SqlConnection(GetConnectionString(SpecifyInitialCatalog, True))

        Try
            TestConnection.Open()
            ErrorMsg = ""
            Return True
        Catch ex As Exception
            ErrorMsg = DataMaster.ExceptionMessage(ex)
            Return False
        Finally
            If TestConnection IsNot Nothing AndAlso TestConnection.State <> ConnectionState.Closed Then
                TestConnection.Close()
            End If
        End Try
    End Function

    Private Sub cmbDefaultDatabase_GotFocus(ByVal sender As Object, ByVal e As EventArgs) _
                                           Handles cmbDefaultDatabase.GotFocus
        ' Static keeps the flag between calls, so a GotFocus raised while the list is still
        ' loading does not start a second query.
        Static Updating As Boolean = False

        If Not Updating Then
            Dim Connection As New SqlConnection(GetConnectionString(False, True))
            Dim DB As DataTable
            Dim R As DataRow

            Try
                Updating = True

                Connection.Open()

                ' The first column of the Databases schema table holds each database name, which
                ' is what gets added below.
                DB = Connection.GetSchema("Databases")

                cmbDefaultDatabase.Items.Clear()

                For Each R In DB.Rows
                    cmbDefaultDatabase.Items.Add(R(0))
                Next
            Catch ex As SqlException
                ' Only SqlException is caught here; any other exception raised during the lookup
                ' leaves this handler.
                MessageBox.Show(DataMaster.ExceptionMessage(ex), "Errore connessione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                Updating = False
                If Connection.State <> ConnectionState.Closed Then
                    Connection.Close()
                    Connection = Nothing
                End If
            End Try
        End If
    End Sub

    Private Sub cmbServerName_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) _
                                        Handles cmbServerName.SelectedIndexChanged
        If cmbServerName.SelectedIndex > -1 Then
            ' Selecting a known server restores its saved authentication mode, credentials and
            ' default database.
            CurrentItem = DBMRU.FindItem("ServerName", cmbServerName.Text)
            If Not CurrentItem Is Nothing Then
                If CurrentItem.GetBoolValue("IntegratedAuth", True) Then
                    ' Changing SelectedIndex raises cmbAuthentication_SelectedIndexChanged, which
                    ' resets the credential fields.
                    cmbAuthentication.SelectedIndex = 0
                Else
                    cmbAuthentication.SelectedIndex = 1
                    ' These are set again here because the change event does not fire when index 1
                    ' was already selected.
                    txtUsername.Text = CurrentItem.GetValue("Username", "")
                    txtPassword.Text = CurrentItem.GetValue("Password", "")
                    chkStorePassword.Checked = (txtPassword.Text <> "")
                End If
                cmbDefaultDatabase.Text = CurrentItem.GetValue("DefaultCatalog", "")
            End If
        End If
    End Sub

    Protected Overrides Function OnGetConnectionString(ByVal EncryptPassword As Boolean) As String
        Return GetConnectionString(EncryptPassword, True)
    End Function

    Protected Overrides Function OnGetProviderName() As String
        Return "SQLServer"
    End Function

    Protected Overrides Sub OnSetConnectionString(ByVal ConnectionString As String)
        'Se parsing troppo complesso ignoro
    End Sub

    Protected Overrides Sub OnParamsLoaded()
        ' Setting SelectedIndex to 0 afterwards fires cmbServerName_SelectedIndexChanged, so the
        ' first MRU entry's settings load into the form.
        cmbServerName.Items.Clear()
        For Each C As DBConnectionInfo In DBMRU
            cmbServerName.Items.Add(C("ServerName"))
        Next
        If cmbServerName.Items.Count > 0 Then _
            cmbServerName.SelectedIndex = 0
    End Sub

    Protected Overrides Sub OnParamsBeforeSave()
        Dim ItemMRU As DBConnectionInfo = DBMRU.FindItem("ServerName", cmbServerName.Text)

        ' An existing entry is removed only when it is not already first, so the Contains check
        ' below re-inserts it at the front. For example, saving B in [A, B, C] gives [B, A, C].
        If Not ItemMRU Is Nothing AndAlso DBMRU.IndexOf(ItemMRU) > 0 Then
            DBMRU.Remove(ItemMRU)
        End If

        If ItemMRU Is Nothing Then _
            ItemMRU = New DBConnectionInfo

        ItemMRU.SetValue("ServerName", cmbServerName.Text, False)
        ItemMRU.SetValue("IntegratedAuth", CBool(IIf(cmbAuthentication.SelectedIndex = 0, True, False)), False)

        ' Credentials are written only for SQL login, so for integrated security any username and
        ' password already in the entry stay as they were.
        If cmbAuthentication.SelectedIndex > 0 Then
            ItemMRU.SetValue("Username", txtUsername.Text, False)
            If chkStorePassword.Checked Then
                ItemMRU.SetValue("Password", txtPassword.Text, True)
            Else
                ItemMRU.SetValue("Password", "", False)
            End If
        End If

        ItemMRU.SetValue("DefaultCatalog", cmbDefaultDatabase.Text, False)

        If Not DBMRU.Contains(ItemMRU) Then
            DBMRU.Insert(0, ItemMRU)
        End If
    End Sub

    Private Sub SQLDiscoverWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) _
                                     Handles SQLDiscoverWorker.DoWork
        Dim DT As DataTable
        ' Runs on a worker thread, so it only builds names and never touches controls.
        Dim Res As New StringCollection

        Try
            DT = System.Data.Sql.SqlDataSourceEnumerator.Instance.GetDataSources
            For Each R As DataRow In DT.Rows
                ' A row with ServerName "DB01" and InstanceName "SQLEXPRESS" gives
                ' "DB01\SQLEXPRESS", and a null instance gives just "DB01".
                Res.Add(CStr(R("ServerName")) & If(R.IsNull("InstanceName"), "", "\" & CStr(R("InstanceName"))))
            Next
            e.Result = Res
        Catch ex As Exception
            ' The exception is stored as the result rather than thrown, so RunWorkerCompleted
            ' tells success from failure by the type of e.Result.
            e.Result = ex
        End Try
    End Sub

    Private Sub SQLDiscoverWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
                                     Handles SQLDiscoverWorker.RunWorkerCompleted
        Discovered = True
        DiscoveringLabel.Visible = False

        If e.Result.GetType Is GetType(StringCollection) Then
            ' Removes the "Rilevamento, attendere..." placeholder added by
            ' ServerSearchButton_Click, but only when it is the sole item.
            If cmbServerName.Items.Count = 1 AndAlso CStr(cmbServerName.Items(0)).EndsWith("...") Then _
                cmbServerName.Items.Clear()

            For Each S As String In DirectCast(e.Result, StringCollection)
                ' Skips duplicates so servers already listed are not added twice.
                If Not cmbServerName.Items.Contains(S) Then
                    cmbServerName.Items.Add(S)
                End If
            Next
        Else
            FriendlyException.Show(DirectCast(e.Result, Exception), "Errore rilevamento istanze SQL Server nella rete locale")
        End If
    End Sub


    Private Sub ServerSearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServerSearchButton.Click
        ' A click while the search is still running is ignored.
        If Not SQLDiscoverWorker.IsBusy Then
            SQLDiscoverWorker.RunWorkerAsync()
            ' The list is cleared so that only the placeholder shows until results arrive.
            cmbServerName.Items.Clear()
            If cmbServerName.Items.Count = 0 Then _
                cmbServerName.Items.Add("Rilevamento, attendere...")
            DiscoveringLabel.Visible = True
        End If
    End Sub
End Class
End Namespace
