' Builds Oracle connection strings from a WinForms control, either from a TNS alias or from host,
' port, service and instance fields, written as an EZConnect string or as a full DESCRIPTION
' block. It also keeps a most-recently-used list (DBMRU) of connection settings: OnParamsLoaded
' fills the alias and host lists from it, the combo selection handlers copy a stored entry back
' into the fields, and OnParamsBeforeSave moves the current entry to the front and writes the
' fields into it. On load the control checks which Oracle client assemblies can be loaded.
' OnTestConnection creates the chosen provider's connection by reflection and opens it.
Imports ZENMEFEN.Data.WinForms
Imports ZENMEFEN.Crypt

Namespace WinForms
Public Class OracleConnector
    Inherits ConnectorControlBase

    Private Sub cmbAuthentication_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbAuthentication.SelectedIndexChanged
        ' Index 0 means integrated security, so the credential boxes are disabled for it and
        ' enabled for any other choice.
        txtUsername.Enabled = cmbAuthentication.SelectedIndex > 0
        txtPassword.Enabled = cmbAuthentication.SelectedIndex > 0
    End Sub

    ''' <summary>
    ''' The DBMRU entry that matches the current alias or host selection, set by the selection
    ''' handlers.
    ''' </summary>
    Private CurrentItem As DBConnectionInfo
    Private Function GetConnectionString(ByVal EncryptPassword As Boolean, Optional ByVal TimeoutSec As Int16 = 10) As String
        Dim res As New System.Text.StringBuilder()
        Dim ServiceNameEmpty As Boolean = False

        ' The TNS tab uses only the alias text; the other tab uses the host fields.
        If Tabs.SelectedTab Is TNSTabPage Then
            res.Append("Data Source=" & TNSComboBox.Text & ";")
        Else
            If EZConnectCheckBox.Checked Then
                ' EZConnect puts the username and password inside the Data Source itself, e.g.
                ' "Data Source=scott/pw@dbhost".
                res.AppendFormat("Data Source={0}/{1}@{2}", txtUsername.Text, txtPassword.Text, HostComboBox.Text)
                ' The default port 1521 is left out, so port 1522 gives "@dbhost:1522" and port
                ' 1521 adds nothing.
                If TCPPortTextBox.Text <> "1521" Then res.AppendFormat(":{0}", TCPPortTextBox.Text)
                If ServiceNameTextBox.Text <> "" Then
                    res.AppendFormat("/{0}", ServiceNameTextBox.Text)
                    ' The flag is set when a service name was appended, which makes the instance
                    ' follow it with one slash.
                    ServiceNameEmpty = True
                End If
                If InstanceTextBox.Text <> "" Then
                    ' With service "orcl" and instance "i1" this gives "@dbhost/orcl/i1". With no
                    ' service it gives "@dbhost//i1".
                    res.AppendFormat(If(ServiceNameEmpty, "/{0}", "//{0}"), InstanceTextBox.Text)
                End If
                res.Append(";")
            Else
                ' The full descriptor always includes the port and adds (SERVER=DEDICATED) only
                ' when that box is checked. The instance field is not used in this form.
                res.AppendFormat("Data Source=(DESCRIPTION=(ADDRESS_LIST=(ADDRESS=(PROTOCOL=TCP)(HOST={0})(PORT={1})))(CONNECT_DATA={2}(SERVICE_NAME={3})));", _
                                      HostComboBox.Text, TCPPortTextBox.Text, If(DedicatedCheckBox.Checked, "(SERVER=DEDICATED)", ""), ServiceNameTextBox.Text)
            End If
        End If

        ' Index 0 adds SSPI and index 1 adds user and password. Any other index adds no
        ' credentials.
        Select Case cmbAuthentication.SelectedIndex
            Case 0
                res.Append("Integrated Security=SSPI;")
            Case 1
                res.Append("User Id=" & txtUsername.Text & ";")
                ' The password is encrypted only when the caller asks for it; the connection test
                ' passes False so the provider gets the plain text.
                res.Append("Password=" & If(EncryptPassword, Crypt.GetEncryptedString(txtPassword.Text, "PWS", True), txtPassword.Text) & ";")
        End Select

        Return res.ToString()
    End Function


    Protected Overrides Function OnGetConnectionString(ByVal EncryptPassword As Boolean) As String
        Return GetConnectionString(EncryptPassword)
    End Function

    Protected Overrides Function OnGetProviderName() As String
        Return "Oracle"
    End Function

    Protected Overrides Sub OnSetConnectionString(ByVal ConnectionString As String)
    End Sub

    ''' <summary>
    ''' Entries with a "TNS" key go to the alias list and all others go to the host list. The first
    ''' MRU entry decides which tab opens.
    ''' </summary>
    Protected Overrides Sub OnParamsLoaded()
        TNSComboBox.Items.Clear()
        HostComboBox.Items.Clear()

        For Each ConnectionInfo As DBConnectionInfo In DBMRU
            If ConnectionInfo.ContainsKey("TNS") Then
                TNSComboBox.Items.Add(ConnectionInfo("TNS"))
            Else
                HostComboBox.Items.Add(ConnectionInfo("Host"))
            End If
        Next

        If DBMRU.Count > 0 AndAlso DBMRU(0).ContainsKey("TNS") Then
            If DBMRU.Count > 0 Then Tabs.SelectedIndex = 0
            ' Setting SelectedIndex raises the combo's SelectedIndexChanged handler, which copies
            ' that entry's settings into the fields.
            If TNSComboBox.Items.Count > 0 Then TNSComboBox.SelectedIndex = 0
        Else
            If DBMRU.Count > 0 Then Tabs.SelectedIndex = 1
            If HostComboBox.Items.Count > 0 Then HostComboBox.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Runs before the parameters are saved and makes the current alias or host the first MRU
    ''' entry.
    ''' </summary>
    Protected Overrides Sub OnParamsBeforeSave()
        Dim ConnectionInfo As DBConnectionInfo = Nothing
        If Tabs.SelectedTab Is TNSTabPage Then
            ConnectionInfo = DBMRU.FindItem("TNS", TNSComboBox.Text)
        Else
            ConnectionInfo = DBMRU.FindItem("Host", HostComboBox.Text)
        End If

        ' An existing entry that is not already first is removed so the insert below can put it at
        ' index 0. An entry already at index 0 stays in place.
        If Not ConnectionInfo Is Nothing AndAlso DBMRU.IndexOf(ConnectionInfo) > 0 Then DBMRU.Remove(ConnectionInfo)
        ' An unknown alias or host gets a new entry, which is then inserted at the front.
        If ConnectionInfo Is Nothing Then ConnectionInfo = New DBConnectionInfo()
        If Not DBMRU.Contains(ConnectionInfo) Then DBMRU.Insert(0, ConnectionInfo)

        If Tabs.SelectedTab Is TNSTabPage Then
            ConnectionInfo.SetValue("TNS", TNSComboBox.Text, False)
        Else
            ConnectionInfo.SetValue("Host", HostComboBox.Text, False)
            ConnectionInfo.SetValue("TCPPort", TCPPortTextBox.Text, False)
            ConnectionInfo.SetValue("ServiceName", ServiceNameTextBox.Text, False)
            ConnectionInfo.SetValue("InstanceName", InstanceTextBox.Text, False)
            ConnectionInfo.SetValue("Dedicated", DedicatedCheckBox.Checked, False)
            ConnectionInfo.SetValue("EZConnect", EZConnectCheckBox.Checked, False)
        End If

        ' Username and password are written only for non-integrated authentication. With
        ' integrated security any stored values are left unchanged.
        ConnectionInfo.SetValue("IntegratedAuth", CBool(IIf(cmbAuthentication.SelectedIndex = 0, True, False)), False)
        If cmbAuthentication.SelectedIndex > 0 Then
            ConnectionInfo.SetValue("Username", txtUsername.Text, False)
            If chkStorePassword.Checked Then
                ' The password is the only value written with True as the third argument.
                ConnectionInfo.SetValue("Password", txtPassword.Text, True)
            Else
                ' When the password is not to be stored, an empty string replaces any earlier
                ' saved password.
                ConnectionInfo.SetValue("Password", "", False)
            End If
        End If
    End Sub

    Private Sub EZConnectCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EZConnectCheckBox.CheckedChanged
        ' EZConnect needs the credentials in the Data Source, so the authentication choice is
        ' locked to username/password while it is checked.
        TxtAuthenticationLabel.Enabled = Not EZConnectCheckBox.Checked
        cmbAuthentication.Enabled = Not EZConnectCheckBox.Checked
        If EZConnectCheckBox.Checked Then cmbAuthentication.SelectedIndex = 1
    End Sub

    ''' <summary>
    ''' Restores the authentication settings of the MRU entry for the chosen alias. An entry without
    ''' "IntegratedAuth" counts as integrated.
    ''' </summary>
    Private Sub TNSComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TNSComboBox.SelectedIndexChanged
        If TNSComboBox.SelectedIndex <= -1 Then Return
        CurrentItem = DBMRU.FindItem("TNS", TNSComboBox.Text)
        If CurrentItem Is Nothing Then Return
        If CurrentItem.GetBoolValue("IntegratedAuth", True) Then
            cmbAuthentication.SelectedIndex = 0
        Else
            cmbAuthentication.SelectedIndex = 1
            txtUsername.Text = CurrentItem.GetValue("Username", "")
            txtPassword.Text = CurrentItem.GetValue("Password", "")
            ' The store-password box follows whether a password was saved.
            chkStorePassword.Checked = txtPassword.Text <> ""
        End If
    End Sub

    ''' <summary>
    ''' On a tab switch, CurrentItem is refreshed from the existing selection. If nothing is
    ''' selected, item 0 is selected, which runs the combo handler.
    ''' </summary>
    Private Sub Tabs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tabs.SelectedIndexChanged
        If Tabs.SelectedTab Is TNSTabPage Then
            If TNSComboBox.SelectedIndex > -1 Then
                CurrentItem = DBMRU.FindItem("TNS", TNSComboBox.Text)
            ElseIf TNSComboBox.Items.Count > 0 Then
                TNSComboBox.SelectedIndex = 0
            End If
        Else
            If HostComboBox.SelectedIndex > -1 Then
                CurrentItem = DBMRU.FindItem("Host", HostComboBox.Text)
            ElseIf HostComboBox.Items.Count > 0 Then
                HostComboBox.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does the same as the TNS handler and also restores the host fields. A missing port gives
    ''' 1521, a missing "Dedicated" gives checked, and a missing "EZConnect" gives unchecked.
    ''' </summary>
    Private Sub HostComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HostComboBox.SelectedIndexChanged
        If HostComboBox.SelectedIndex <= -1 Then Return
        CurrentItem = DBMRU.FindItem("Host", HostComboBox.Text)
        If CurrentItem Is Nothing Then Return
        If CurrentItem.GetBoolValue("IntegratedAuth", True) Then
            cmbAuthentication.SelectedIndex = 0
        Else
            cmbAuthentication.SelectedIndex = 1
            txtUsername.Text = CurrentItem.GetValue("Username", "")
            txtPassword.Text = CurrentItem.GetValue("Password", "")
            chkStorePassword.Checked = txtPassword.Text <> ""
        End If
        TCPPortTextBox.Text = CStr(CurrentItem.GetIntValue("TCPPort", CInt("1521")))
        ServiceNameTextBox.Text = CurrentItem.GetValue("ServiceName", "")
        InstanceTextBox.Text = CurrentItem.GetValue("InstanceName", "")
        DedicatedCheckBox.Checked = CurrentItem.GetBoolValue("Dedicated", True)
        ' Setting EZConnect last lets its handler override the authentication choice made above.
        EZConnectCheckBox.Checked = CurrentItem.GetBoolValue("EZConnect", False)
    End Sub

    ''' <summary>
    ''' Tries each provider assembly and marks its combo item with [OK], [ERR] or the exception type
    ''' name. The first provider that loads is selected, and item 0 when neither loads.
    ''' </summary>
    Private Sub CheckProviders()
        Dim ProvidersOK As Boolean() = New Boolean() {False, False}
        Dim a As System.Reflection.Assembly
        Try
            a = System.Reflection.Assembly.Load("System.Data.OracleClient, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089")
            If Not a Is Nothing Then
                ProviderComboBox.Items(0) = CStr(ProviderComboBox.Items(0)) & " [OK]"
                ProvidersOK(0) = True
            Else
                ProviderComboBox.Items(0) = CStr(ProviderComboBox.Items(0)) & " [ERR]"
            End If
        Catch ex As Exception
            ProviderComboBox.Items(0) = CStr(ProviderComboBox.Items(0)) & " [ERR:" & ex.GetType().Name & "]"
        End Try

        Try
            ' A copy of Oracle.DataAccess.dll in the application folder is used before the one
            ' found by strong name.
            If System.IO.File.Exists(SHA.AppPath & "\Oracle.DataAccess.dll") Then
                a = System.Reflection.Assembly.LoadFile(SHA.AppPath & "\Oracle.DataAccess.dll")
            Else
                a = System.Reflection.Assembly.Load("Oracle.DataAccess, Version=2.111.7.20, Culture=neutral, PublicKeyToken=89b483f429c47342")
            End If
            If Not a Is Nothing Then
                ProviderComboBox.Items(1) = CStr(ProviderComboBox.Items(1)) & " [OK]"
                ProvidersOK(1) = True
            Else
                ProviderComboBox.Items(1) = CStr(ProviderComboBox.Items(1)) & " [ERR]"
            End If
        Catch ex As Exception
            ProviderComboBox.Items(1) = CStr(ProviderComboBox.Items(1)) & " [ERR:" & ex.GetType().Name & "]"
        End Try

        If ProvidersOK(0) Then
            ProviderComboBox.SelectedIndex = 0
        ElseIf ProvidersOK(1) Then
            ProviderComboBox.SelectedIndex = 1
        Else
            ProviderComboBox.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty string on success, or the exception message on any failure, including a
    ''' failure to load the provider.
    ''' </summary>
    Protected Overrides Function OnTestConnection() As String
        Dim ass As System.Reflection.Assembly = Nothing
        Dim cn As System.Data.IDbConnection = Nothing
        Try
            Select Case ProviderComboBox.SelectedIndex
                Case 0
                    ass = System.Reflection.Assembly.Load("System.Data.OracleClient, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089")
                    ' Creating the connection by type name through reflection means neither
                    ' provider is needed until a test runs.
                    cn = CType(ass.CreateInstance("System.Data.OracleClient.OracleConnection"), System.Data.IDbConnection)
                Case 1
                    If System.IO.File.Exists(SHA.AppPath & "\Oracle.DataAccess.dll") Then
                        ass = System.Reflection.Assembly.LoadFile(SHA.AppPath & "\Oracle.DataAccess.dll")
                    Else
                        ass = System.Reflection.Assembly.Load("Oracle.DataAccess, Version=2.111.7.20, Culture=neutral, PublicKeyToken=89b483f429c47342")
                    End If
                    cn = CType(ass.CreateInstance("Oracle.DataAccess.Client.OracleConnection"), System.Data.IDbConnection)
            End Select

            ' When no connection object was created, an exception is thrown so the Catch turns it
            ' into the returned message.
            If cn Is Nothing Then
                Throw New NullReferenceException("Errore creazione connessione dall'assembly " & (If(ass.FullName, "<NULL>")))
            End If
            cn.ConnectionString = GetConnectionString(False)
            cn.Open()
            Return ""
        Catch ex As Exception
            Return DataMaster.ExceptionMessage(ex)
        Finally
            ' The connection is closed only if it was created and is not already closed, so it is
            ' released on both the success and failure paths.
            If Not (cn Is Nothing OrElse cn.State = ConnectionState.Closed) Then cn.Close()
        End Try
    End Function

    Private Sub OracleConnector_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Sets integrated authentication as the starting choice, which also disables the
        ' credential boxes, before the providers are checked.
        cmbAuthentication.SelectedIndex = 0
        CheckProviders()
    End Sub

End Class
End Namespace
