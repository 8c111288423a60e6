' Loads and saves the program's terminals, user groups, users, configuration entries, download
' batches, punches (Timbs) and punch edits in a SQLite database, and compacts the database file on
' request. Many methods run their SQL through DM and close its connection in a Finally block, so
' the connection is closed again after the call. Methods that take an optional UseDM run on that
' DataMaster instead and leave it open, and GetTimbs and GetUserTimbEdits open their own
' DataMaster on ConnectionString. Saving or deleting a user also writes pending-change rows into
' DipChanges and FPChanges for the devices returned by Terms.GetPushDevices, so those rows depend
' on the terminal list that LoadTerms builds. Several commands are created once, kept in module
' fields or Static locals, and given new parameter values on each call.
Imports ZENMEFEN.Data
Imports ZENMEFEN.ZLib
Imports ZENMEFEN.WinForms.Dialogs

Friend Module DB
#Region "Terms"
    ''' <summary>
    ''' Rebuilds Terms.Devices and the main form's terminal list from the Devices table, reading
    ''' rows in ID order. Errors are passed to ElabEx and are not rethrown, so a failure part way
    ''' through leaves only the terminals read before the bad row.
    ''' </summary>
    Friend Sub LoadTerms()
        Dim DR As DataRow
        Dim Term As ZTerm, URI As String

        Dim IP3 As Integer = 255
        Dim IP4 As Integer = 0

        Try
            Terms.Devices.Clear()

            If MainForm IsNot Nothing Then MainForm.TermsListView.Items.Clear()

            For Each DR In DM.GetDataTable("SELECT * FROM Devices ORDER BY ID").Rows
                URI = DR.GetValue("URI", DirectCast(Nothing, String)) ' se NULL genera eccezione
                ' A NULL URI stops the whole loop. Terminals already added stay in Terms.Devices.
                If URI Is Nothing Then Throw New ArgumentException("URI nullo non valido da DB")

                If URI.StartsWith("PUSH://") Then
                    URI = "UDP://255.255." & IP3 & "." & IP4
                    IP4 += 1
                    If IP4 > 255 Then IP4 = 0 : IP3 -= 1
                End If

                Term = ZTermFactory.Create(URI)

                ' A NULL Pin leaves the pin that ZTermFactory.Create gave the terminal.
                If Not DR.IsNull("Pin") Then Term.Pin = CInt(DR.Item("Pin"))

                ' NULL Platform, Model and SerialNumber columns are passed as Nothing. Name and
                ' Code are passed as stored, and the last argument is a text built from
                ' UsercodeMaxLen, such as "UserCodeLength = 8".
                Term.SetData(False, If(Not DR.IsNull("Platform"), DR.Item("Platform"), Nothing), Nothing,
                             If(Not DR.IsNull("Model"), DR.Item("Model"), Nothing), Nothing,
                             If(Not DR.IsNull("SerialNumber"), DR.Item("SerialNumber"), Nothing), DR.Item("Name"), DR.Item("Code"),
                             "UserCodeLength = " & DR.Item("UsercodeMaxLen"))

                ' The source row is kept on Tag as a DBTermInfo for later use by other code.
                Term.Tag = New DBTermInfo(DR)
                ' DebugMode can only switch logging on here. A NULL value counts as False, and the
                ' IsLogActive value the terminal already has is kept.
                If SHA.IsNull(DR.Item("DebugMode"), False) = True Then Term.IsLogActive = True

                Terms.AddDevice(Term, False, False)
            Next
        Catch ex As Exception
            ' Errors are reported here and not thrown to the caller, so the caller cannot tell a
            ' partial load from a complete one.
            ElabEx(ex, "Errore caricamento terminali")
        Finally
            DM.CloseConnection()
        End Try
    End Sub

    ''' <summary>
    ''' Inserts the terminal when Term.Info.ID is 0 or negative, otherwise updates its row by ID.
    ''' After an insert the new ID is read back by URI and stored in Term.Info.ID. Any failure,
    ''' including a lookup that finds no row, is wrapped in an ApplicationException that carries
    ''' Term.StandardName.
    ''' </summary>
    Friend Sub SaveTerm(ByVal Term As ZTerm)
        Dim NewTerm As Boolean = (Term.Info.ID <= 0)

        Dim TermID As Integer

        Try
            If Not NewTerm Then
                Dim Cmd As IDbCommand = DM.CreateCommand("UPDATE Devices SET " & If(Not Term.Info.IsPush, "URI = @URI, ", "") & "Name = @Name, Active = @Active, Pin = @Pin, " &
                                                         "Model = @Model, SerialNumber = @SerialNumber, ExportFilename = @ExportFilename, ExportRecordFormat = @ExportRecordFormat, " &
                                                         "UsercodeMaxLen = @UsercodeMaxLen, Code = @Code, Platform = @Platform , PushCommands = @PushCommands, MACAddress = @MacAddress, " &
                                                         "DiscardTimbs = @DiscardTimbs WHERE ID = @ID", DM.CreateParameter("@ID", DbType.Int32, Term.Info.ID),
                                                         DM.CreateParameter("@Name", DbType.String, Term.Name), DM.CreateParameter("@Active", DbType.Boolean, Term.Info.Active),
                                                         DM.CreateParameter("@Pin", DbType.Int32, Term.Pin),
                                                         DM.CreateParameter("@Model", DbType.String, If(Term.DeviceModelRequested, Term.DeviceModel(False), Nothing)),
                                                         DM.CreateParameter("@SerialNumber", DbType.String, If(Term.SerialNumberRequested, Term.SerialNumber, Nothing)),
                                                         DM.CreateParameter("@ExportFilename", DbType.String, Term.Info.ExportFilenameFormat),
                                                         DM.CreateParameter("@ExportRecordFormat", DbType.String, Term.Info.ExportRecordFormat),
                                                         DM.CreateParameter("@UsercodeMaxLen", DbType.Int32, Term.UserCodeMaxLength(False)),
                                                         DM.CreateParameter("@Code", DbType.String, Term.Info.Code),
                                                         DM.CreateParameter("@Platform", DbType.String, If(Term.PlatformRequested, Term.Platform, Nothing)),
                                                         DM.CreateParameter("@PushCommands", DbType.String, Term.Info.PushCommands & ""),
                                                         DM.CreateParameter("@MacAddress", DbType.String, Term.Info.MACAddress?.ToString()),
                                                         DM.CreateParameter("@DiscardTimbs", DbType.Boolean, Term.Info.DiscardTimbs))
                ' @URI is added only in the case where the SQL above contains it, so the
                ' parameters match the conditional SET clause.
                If Not Term.Info.IsPush Then DataMaster.CreateParameter(Cmd, "@URI", DbType.String, Term.URI)
                DM.Execute(Cmd)

                TermID = Term.Info.ID
            Else
                ' The insert always writes Term.URI, push devices included, and sets the other
                ' columns the same way as the update.
                DM.Execute("INSERT INTO Devices (URI, Name, Active, Pin, Model, SerialNumber, ExportFilename, ExportRecordFormat, UsercodeMaxLen, Code, Platform, PushCommands, MACAddress, DiscardTimbs) " &
                           "VALUES(@URI, @Name, @Active, @Pin, @Model, @SerialNumber, @ExportFilename, @ExportRecordFormat, @UsercodeMaxLen, @Code, @Platform, @PushCommands, @MacAddress, @DiscardTimbs)",
                           DM.CreateParameter("@URI", DbType.String, Term.URI),
                           DM.CreateParameter("@Name", DbType.String, Term.Name), DM.CreateParameter("@Active", DbType.Boolean, Term.Info.Active),
                           DM.CreateParameter("@Pin", DbType.Int32, Term.Pin),
                           DM.CreateParameter("@Model", DbType.String, If(Term.DeviceModelRequested, Term.DeviceModel(False), Nothing)),
                           DM.CreateParameter("@SerialNumber", DbType.String, If(Term.SerialNumberRequested, Term.SerialNumber, Nothing)),
                           DM.CreateParameter("@ExportFilename", DbType.String, Term.Info.ExportFilenameFormat),
                           DM.CreateParameter("@ExportRecordFormat", DbType.String, Term.Info.ExportRecordFormat),
                           DM.CreateParameter("@UsercodeMaxLen", DbType.Int32, Term.UserCodeMaxLength(False)),
                           DM.CreateParameter("@Code", DbType.String, Term.Info.Code),
                           DM.CreateParameter("@Platform", DbType.String, If(Term.PlatformRequested, Term.Platform, Nothing)),
                           DM.CreateParameter("@PushCommands", DbType.String, Term.Info.PushCommands & ""),
                           DM.CreateParameter("@MacAddress", DbType.String, Term.Info.MACAddress?.ToString()),
                           DM.CreateParameter("@DiscardTimbs", DbType.Boolean, Term.Info.DiscardTimbs))
                ' The new row is found by URI, so this lookup assumes the URI identifies the row
                ' just inserted. The -1 fallback means no row was found.
                TermID = DM.ExecuteScalar("SELECT ID FROM Devices WHERE URI = @URI", -1, DM.CreateParameter("@URI", DbType.String, Term.URI))
                If TermID > -1 Then
                    Term.Info.ID = TermID
                Else
                    ' This exception is caught below and wrapped like any other save error.
                    Throw New Exception("Il terminale salvato non è stato trovato!")
                End If
            End If

            ' The log entry is written only after the SQL has succeeded.
            If NewTerm Then AddLog(EventType.Info, Term, "Aggiunto terminale") Else AddLog(EventType.Info, Term, "Aggiornato terminale")
        Catch ex As Exception
            Throw New ApplicationException("Errore salvataggio terminale " & Term.StandardName, ex)
        Finally
            DM.CloseConnection()
        End Try
    End Sub

    ''' <summary>
    ''' Runs three statements in one transaction. Punches keep their rows but lose the device link
    ''' (Device becomes NULL), user-device links are deleted, and then the device row is deleted.
    ''' Any failure rolls back all three and is rethrown wrapped with Term.StandardName.
    ''' </summary>
    Friend Sub RemoveTerm(ByVal Term As ZTerm)
        Dim TermID As Integer = Term.Info.ID

        Try
            DM.CreateTransaction()

            ' Punch history is kept on purpose: only the reference to this terminal is cleared,
            ' before the device row is removed.
            DM.Execute("UPDATE Timbs SET Device = NULL WHERE Device = " & TermID)
            DM.Execute("DELETE FROM UsersDevices WHERE Device = " & TermID)

            DM.Execute("DELETE FROM Devices WHERE ID = " & TermID)

            DM.CommitTransaction()

            ' The removal is logged only after the commit has succeeded.
            AddLog(EventType.Info, Term, "Rimosso terminale")
        Catch ex As Exception
            DM.RollBackTransaction()

            Throw New ApplicationException("Errore cancellazione terminale " & Term.StandardName, ex)
        Finally
            DM.CloseConnection()
        End Try
    End Sub

    ''' <summary>
    ''' Writes only the Name column for Term.Info.ID and leaves every other column unchanged.
    ''' </summary>
    Friend Sub RenameTerm(ByVal Term As ZTerm)
        Try
            DM.Execute("UPDATE Devices SET Name = @Name WHERE ID = @ID", DM.CreateParameter("@Name", DbType.String, Term.Name),
                       DM.CreateParameter("@ID", DbType.Int32, Term.Info.ID))

            AddLog(EventType.Info, Term, "Rinominato terminale")
        Catch ex As Exception
            Throw New ApplicationException("Errore rinominazione terminale " & Term.StandardName, ex)
        Finally
            DM.CloseConnection()
        End Try
    End Sub
#End Region

#Region "Users Groups"
    ''' <summary>
    ''' Reads every UsersGroups row into a new UsersGroupsList, which is empty when the table is
    ''' empty. Failures are wrapped with a message naming the table.
    ''' </summary>
    Public Function LoadUsersGroups() As UsersGroupsList
        Try
            Dim ToRet As UsersGroupsList = New UsersGroupsList

            For Each DR As DataRow In DM.GetDataTable("SELECT * From UsersGroups;").Rows
                ToRet.Add(New UsersGroupInfo(DR))
            Next

            Return ToRet
        Catch ex As Exception
            Throw New Exception("Caricamento UsersGroups fallito", ex)
        Finally
            DM.CloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' Returns True when at least one row was deleted, and False for an ID that does not exist.
    ''' </summary>
    Public Function DeleteUsersGroup(ByVal ID As Integer) As Boolean
        Try
            Return DM.Execute("DELETE FROM UsersGroups WHERE ID = " & ID) > 0
        Catch ex As Exception
            Throw New Exception("Eliminazione UsersGroups con ID = " & ID & " fallito", ex)
        Finally
            DM.CloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' An ID of exactly 0 means insert, and any other value updates the row with that ID. The two
    ''' commands are Static, created on first use with placeholder values, and only have their
    ''' values replaced on later calls. The method returns the ID the group has after saving.
    ''' </summary>
    Public Function SaveUsersGroup(ByVal UsersGroup As UsersGroupInfo) As Integer
        Static CmdInsert As IDbCommand = Nothing, CmdUpdate As IDbCommand = Nothing
        Try
            If UsersGroup.ID = 0 Then
                If CmdInsert Is Nothing Then CmdInsert = DM.CreateCommand("INSERT INTO UsersGroups(Code, Name, TermIDs) VALUES(@Code, @Name, @TermIDs); SELECT last_insert_rowid();",
                                                 DM.CreateParameter("@Code", DbType.String, Nothing), DM.CreateParameter("@Name", DbType.String, Nothing), DM.CreateParameter("@TermIDs", DbType.String, Nothing))
                DataMaster.SetParameters(CmdInsert, New ParamValue("@Code", UsersGroup.Code), New ParamValue("@Name", UsersGroup.Name), New ParamValue("@TermIDs", UsersGroup.TermIDs))
                ' The insert command ends with SELECT last_insert_rowid(), so ExecuteScalar
                ' returns the new row's ID. The fallback value is 0.
                UsersGroup.SetID(DM.ExecuteScalar(CmdInsert, 0))

                ' An ID still at 0 means no row ID came back. This throws, and the catch below
                ' wraps the error.
                If UsersGroup.ID = 0 Then Throw New Exception("Il gruppo con codice " & UsersGroup.Code & " non è stato salvato correttamente")
            Else
                If CmdUpdate Is Nothing Then CmdUpdate = DM.CreateCommand("UPDATE UsersGroups SET Code = @Code, Name = @Name, TermIDs = @TermIDs WHERE ID = @ID",
                                                 DM.CreateParameter("@Code", DbType.String, Nothing), DM.CreateParameter("@Name", DbType.String, Nothing),
                                                 DM.CreateParameter("@TermIDs", DbType.String, Nothing), DM.CreateParameter("@ID", DbType.Int32, Nothing))
                DataMaster.SetParameters(CmdUpdate, New ParamValue("@Code", UsersGroup.Code), New ParamValue("@Name", UsersGroup.Name), New ParamValue("@TermIDs", UsersGroup.TermIDs),
                                         New ParamValue("@ID", UsersGroup.ID))
                DM.Execute(CmdUpdate)
            End If

            Return UsersGroup.ID
        Catch ex As Exception
            Throw New Exception("Salvataggio UsersGroups con ID = " & UsersGroup.ID & " fallito", ex)
        Finally
            DM.CloseConnection()
        End Try
    End Function
#End Region

#Region "Users"
    ''' <summary>
    ''' Loads all users together with their group objects and fingerprints. Groups are loaded first,
    ''' and all fingerprints come from one query. Each user's fingerprints are then taken from that
    ''' in-memory table with DataTable.Select, filtered on the user ID and sorted by FingerIndex, so
    ''' there is no query per user.
    ''' </summary>
    Public Function GetAllUsers() As DBUsersList
        Dim ToRet As DBUsersList = New DBUsersList
        Dim SQ As SQLSelectQuery = New SQLSelectQuery("Users", "*", "Code")

        Try
            ToRet.Groups = LoadUsersGroups()

            Dim FPsDT As DataTable = DM.GetDataTable("SELECT * FROM Fingerprints;")

            For Each DR As DataRow In DM.GetDataTable(SQ.ToString()).Rows
                ' DataTable.Select runs on the already loaded table. A user with no fingerprints
                ' gets an empty array, which adds nothing in GetUserFromDR.
                ToRet.Add(GetUserFromDR(DR, ToRet.Groups, FPsDT.Select("User = " & DR("ID"), "FingerIndex")))
            Next

            Return ToRet
        Catch ex As Exception
            Throw New Exception("Caricamento di tutti gli utenti fallito", ex)
        Finally
            DM.CloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' Maps a Users row to a DBUserInfo without querying the database. RFID falls back to 0, and
    ''' Password and ExportCode fall back to Nothing, when their columns are NULL. UserType is read
    ''' as a byte and cast to UserPrivileges. PermissionMask falls back to 65535 through GetValue.
    ''' </summary>
    Public Function GetUserFromDR(ByVal DR As DataRow, ByVal Groups As UsersGroupsList, Optional ByVal FingerprintsDRS As DataRow() = Nothing) As DBUserInfo
        Dim ToRet As DBUserInfo = New DBUserInfo()

        ToRet.ID = DR("ID")
        ToRet.Active = DR("Active")
        ToRet.Code = DR("Code")
        ToRet.Name = DR("Name")
        ToRet.Surname = DR("Surname")
        ToRet.RFID = If(Not DR.IsNull("RFID"), DR("RFID"), 0)
        ToRet.Password = If(Not DR.IsNull("Password"), DR("Password"), Nothing)
        ToRet.Type = CType(CByte(DR("UserType")), UserPrivileges)
        ToRet.ExportCode = If(Not DR.IsNull("ExportCode"), DR("ExportCode"), Nothing)

        ' Fingerprint rows are optional. When none are passed, the user's Fingerprints collection
        ' is left as the constructor created it.
        If FingerprintsDRS IsNot Nothing Then
            For Each FPDR As DataRow In FingerprintsDRS
                ToRet.Fingerprints.Add(New DBFingerprintInfo(FPDR, ToRet))
            Next
        End If

        ToRet.EncryptedPassword = DR.GetValue("EncryptedPassword", DirectCast(Nothing, String))
        ToRet.PermissionMask = DR.GetValue("PermissionMask", 65535UI)
        ToRet.WebLastAccess = DR.GetNullable(Of DateTime)("WebLastAccess")
        ToRet.WebLastAccessIP = DR.GetValue("WebLastAccessIP", DirectCast(Nothing, String))

        ' Changed is reset after loading, so rows read from the database do not count as edits.
        ' SaveUser checks this flag to decide whether to rewrite fingerprints and queue FPChanges.
        ToRet.Fingerprints.Changed = False

        Dim IDGroup As Integer? = DR.GetNullable(Of Integer)("Group")

        ' A group is attached only when a group list was passed, the Group column is not NULL, and
        ' the list contains that ID. Otherwise Group stays Nothing, and SaveUser later writes 0
        ' for it.
        If Groups IsNot Nothing AndAlso IDGroup.HasValue AndAlso Groups.Contains(IDGroup.Value) Then
            ToRet.Group = Groups(IDGroup.Value)
        End If

        Return ToRet
    End Function

    ''' <summary>
    ''' Inserts or updates the user, then queues change rows for push devices. A DipChanges 'U' row
    ''' is queued for each push device in the user's group scope. When fingerprints changed or the
    ''' user is being activated, the stored fingerprints are marked 'D' on every push device,
    ''' deleted, reinserted from U.Fingerprints and marked 'U'. Returns the user's ID, which is
    ''' newly assigned for a new user.
    ''' </summary>
    Public Function SaveUser(ByVal U As DBUserInfo) As Integer
        Try
            Dim IsNew As Boolean = U.ID <= 0
            Dim IsActivating As Boolean

            If Not IsNew Then
                ' IsActivating is True only when the user is saved as active and the stored row
                ' says inactive. For example, stored Active 0 and U.Active True gives True. If the
                ' row is missing, the False fallback makes an active save count as activating.
                IsActivating = U.Active AndAlso Not DM.ExecuteScalar("SELECT Active FROM Users WHERE ID = " & U.ID, False)

                ' RFID values that are not positive are written as 0, and a missing group is
                ' written as 0. DateModified is set to the current local time on every save.
                DM.Execute("UPDATE Users SET Active = @Active, Name = @Name, Surname = @Surname, Code = @Code, RFID = @RFID, " &
                           "Password = @Password, UserType = @UserType, ExportCode = @ExportCode, DateModified = @DateModified, " &
                           "EncryptedPassword = @EncryptedPassword, PermissionMask = @PermissionMask, [Group] = @Group WHERE ID = @ID",
                           DM.CreateParameter("@ID", DbType.Int32, U.ID), DM.CreateParameter("@Active", DbType.Boolean, U.Active),
                           DM.CreateParameter("@Name", DbType.String, U.Name), DM.CreateParameter("@Surname", DbType.String, U.Surname),
                           DM.CreateParameter("@Code", DbType.String, U.Code),
                           DM.CreateParameter("@RFID", DbType.String, If(U.RFID > 0, CULng(U.RFID), 0)),
                           DM.CreateParameter("@Password", DbType.String, U.Password),
                           DM.CreateParameter("@UserType", DbType.Byte, CInt(U.Type)),
                           DM.CreateParameter("@ExportCode", DbType.String, U.ExportCode),
                           DM.CreateParameter("@DateModified", DbType.DateTime, Now),
                           DM.CreateParameter("@EncryptedPassword", DbType.String, U.EncryptedPassword),
                           DM.CreateParameter("@PermissionMask", DbType.UInt32, CUInt(U.PermissionMask)),
                           DM.CreateParameter("@Group", DbType.Int32, If(U.Group IsNot Nothing, U.Group.ID, 0)))
            Else
                ' The insert returns last_insert_rowid(), which becomes U.ID before the change
                ' rows below are written. Those rows need this ID.
                U.ID = DM.ExecuteScalar("INSERT INTO Users (Active, Name, Surname, Code, RFID, Password, UserType, ExportCode, DateModified, " &
                                        "EncryptedPassword, PermissionMask, [Group]) " &
                                        "VALUES(@Active, @Name, @Surname, @Code, @RFID, @Password, @UserType, @ExportCode, @DateModified, " &
                                        "@EncryptedPassword, @PermissionMask, @Group); SELECT last_insert_rowid();",
                                        DM.CreateParameter("@Active", DbType.Boolean, U.Active),
                                        DM.CreateParameter("@Name", DbType.String, U.Name), DM.CreateParameter("@Surname", DbType.String, U.Surname),
                                        DM.CreateParameter("@Code", DbType.String, U.Code),
                                        DM.CreateParameter("@RFID", DbType.String, If(U.RFID > 0, CULng(U.RFID), 0)),
                                        DM.CreateParameter("@Password", DbType.String, U.Password),
                                        DM.CreateParameter("@UserType", DbType.Byte, CInt(U.Type)),
                                        DM.CreateParameter("@ExportCode", DbType.String, U.ExportCode),
                                        DM.CreateParameter("@DateModified", DbType.DateTime, Now),
                                        DM.CreateParameter("@EncryptedPassword", DbType.String, U.EncryptedPassword),
                                        DM.CreateParameter("@PermissionMask", DbType.UInt32, CUInt(U.PermissionMask)),
                                        DM.CreateParameter("@Group", DbType.Int32, If(U.Group IsNot Nothing, U.Group.ID, 0)))
                ' A user created as active counts as activating, so the fingerprint block below
                ' sends the user's fingerprints to the devices.
                If U.Active Then IsActivating = True
            End If

            ' INSERT OR REPLACE means a queued row that conflicts on a unique constraint of
            ' DipChanges is overwritten, not added again.
            For Each Term As ZTerm In Terms.GetPushDevices
                ' The user is queued for every push device when there is no group or the group
                ' covers all terminals. Otherwise only the group's terminals are included.
                If U.Group Is Nothing OrElse U.Group.AllTerms OrElse U.Group.Terms.ContainsID(Term.Info.ID, Nothing) Then
                    DM.Execute("INSERT Or REPLACE INTO DipChanges(TermID, DipID, DipCode, Change) " &
                               "VALUES(" & Term.Info.ID & ", " & U.ID & ", " & DataMaster.GetFilterValue(U.Code) & ", 'U');")
                End If
            Next

            ' Fingerprints are rewritten when they were edited, and also when the user is
            ' activated so that devices get them again.
            If U.Fingerprints.Changed OrElse IsActivating Then
                ' The 'D' rows are built from the fingerprints currently stored, so each old
                ' fingerprint is marked for removal on every push device. This block does not
                ' apply the group filter used for DipChanges.
                For Each FPDR As DataRow In DM.GetDataTable("SELECT * FROM Fingerprints WHERE User = " & U.ID).Rows
                    For Each Term As ZTerm In Terms.GetPushDevices()
                        DM.Execute("INSERT OR REPLACE INTO FPChanges(FPID, UserCode, FingerIndex, DeviceID, Change) 
                                    VALUES(" & FPDR.GetValue("ID", 0) & ", " & DataMaster.GetFilterValue(U.Code) & ", " & FPDR.GetValue("FingerIndex", 0) & ", " & Term.Info.ID & ", 'D');")
                    Next
                Next

                ' per prudenza se si fa l'update va in errore manca l'eliminazione della vecchia entità
                DM.Execute("DELETE FROM Fingerprints WHERE User = " & U.ID)

                ' FP.ID is read right after InsertIntoDB for the 'U' row, so each 'U' row refers
                ' to the fingerprint as just stored.
                For Each FP As DBFingerprintInfo In U.Fingerprints
                    FP.InsertIntoDB()

                    For Each Term As ZTerm In Terms.GetPushDevices()
                        DM.Execute("INSERT OR REPLACE INTO FPChanges(FPID, UserCode, FingerIndex, DeviceID, Change) 
                                    VALUES(" & FP.ID & ", " & DataMaster.GetFilterValue(U.Code) & ", " & FP.FingerIndex & ", " & Term.Info.ID & ", 'U');")
                    Next
                Next

                ' The flag is reset so that a later save without edits skips this block.
                U.Fingerprints.Changed = False
            End If

            If IsNew Then AddLog(EventType.Info, "Aggiunto utente " & U.ToString() & ", " & U.Fingerprints.Count & " impronte") _
                Else AddLog(EventType.Info, "Modificato utente " & U.ToString() & ", " & U.Fingerprints.Count & " impronte")

            Return U.ID
        Catch ex As Exception
            ' U?. keeps the message from throwing when U is Nothing. In that case the name part is
            ' empty.
            Throw New ApplicationException("Errore salvataggio utente " & U?.Name & " " & U?.Surname, ex)
        Finally
            DM.CloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' Returns True as soon as one punch or one punch edit refers to the user, checking Timbs
    ''' first. The 0 fallback covers the case where no row is found.
    ''' </summary>
    Public Function UserHasAssociatedData(ByVal UserID As Integer) As Boolean
        Try
            ' Prima devo verificare che l'utente non abbia timbrature collegate
            If DM.ExecuteScalar("SELECT ID FROM Timbs WHERE User = " & UserID & " LIMIT 1", 0) > 0 Then
                Return True
            ElseIf DM.ExecuteScalar("SELECT ID FROM TimbEdits WHERE User = " & UserID & " LIMIT 1", 0) > 0 Then
                Return True
            Else
                Return False
            End If
        Finally
            DM.CloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' Deletes a user and everything attached to it. The order is: check for punch data, delete
    ''' fingerprints and device links, delete edits and punches, queue a 'D' DipChanges row for each
    ''' push device, then delete the Users row. With UseTransactions False the caller's transaction
    ''' and connection are used and left open. Any error is logged with the user and rethrown.
    ''' </summary>
    Public Sub DeleteUser(ByVal User As DBUserInfo, Optional ByVal UseTransactions As Boolean = True, Optional ByVal AllowDeleteOnAssociatedData As Boolean = False)
        Try
            If UseTransactions Then DM.CreateTransaction()

            ' Prima devo verificare che l'utente non abbia timbrature collegate
            If Not AllowDeleteOnAssociatedData AndAlso UserHasAssociatedData(User.ID) Then
                ' This exception is raised inside the Try. It is logged, the transaction is rolled
                ' back when one was opened, and the exception is rethrown.
                Throw New ApplicationException("L'utente " & User.ToString() & " ha associate delle timbrature: impossibile eliminarlo!")
            End If

            DM.Execute("DELETE FROM Fingerprints WHERE User = " & User.ID)
            DM.Execute("DELETE FROM UsersDevices WHERE User = " & User.ID)

            ' These deletes affect rows only when AllowDeleteOnAssociatedData is True, because
            ' otherwise the check above has already stopped the method when such rows exist.
            DM.Execute("DELETE FROM TimbEdits WHERE User = " & User.ID)
            DM.Execute("DELETE FROM Timbs WHERE User = " & User.ID)

            ' The delete is queued for every push device, whatever the user's group. This matches
            ' the fact that the user row disappears from the database.
            For Each Term As ZTerm In Terms.GetPushDevices()
                DM.Execute("INSERT OR REPLACE INTO DipChanges(TermID, DipID, DipCode, Change) " &
                           "VALUES(" & Term.Info.ID & ", " & User.ID & ", " & DataMaster.GetFilterValue(User.Code) & ", 'D');")
            Next

            DM.Execute("DELETE FROM Users WHERE ID = " & User.ID)

            If UseTransactions Then DM.CommitTransaction()

            AddLog(EventType.Info, "Cancellato utente " & User.ToString())
        Catch ex As Exception
            If UseTransactions Then DM.RollBackTransaction()
            AddLog(EventType.Error, "Errore cancellazione utente = " & User.ToString(), ex)
            ' A bare Throw rethrows the same exception with its original stack trace.
            Throw
        Finally
            ' The connection is closed only when this method opened the transaction, so a caller
            ' that passes False keeps its connection.
            If UseTransactions Then DM.CloseConnection()
        End Try
    End Sub
#End Region

#Region "Operational Params"
    ''' <summary>
    ''' Returns the Value stored under Key, or DefaultValue when no row is found. The result is
    ''' converted with CStr.
    ''' </summary>
    Public Function GetConfig(ByVal Key As String, Optional ByVal DefaultValue As String = Nothing) As String
        Try
            Return CStr(DM.ExecuteScalar("SELECT [Value] FROM Config WHERE [Name] = @Name LIMIT 1", DefaultValue,
                                         DM.CreateParameter("@Name", DbType.String, Key)))
        Catch ex As Exception
            Throw New Exception("Errore reperimento voce di configurazione " & Key, ex)
        Finally
            DM.CloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' For a missing key the default is passed as its string form, for example "True".
    ''' SHA.ConvertToBoolean then turns the text into a Boolean, with DefaultValue as its fallback.
    ''' </summary>
    Public Function GetConfigBoolean(ByVal Key As String, Optional ByVal DefaultValue As Boolean = False) As Boolean
        Try
            Return SHA.ConvertToBoolean(CStr(DM.ExecuteScalar("SELECT [Value] FROM Config WHERE [Name] = @Name LIMIT 1", DefaultValue.ToString(),
                                                              DM.CreateParameter("@Name", DbType.String, Key))), DefaultValue)
        Catch ex As Exception
            Throw New Exception("Errore reperimento voce di configurazione booleana " & Key, ex)
        Finally
            DM.CloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' INSERT OR REPLACE writes the entry whether or not it already exists, replacing any row that
    ''' conflicts on a unique constraint of Config. The key is passed as a parameter, and the value
    ''' is placed in the SQL text through DataMaster.GetFilterValue.
    ''' </summary>
    Public Sub SetConfig(ByVal Key As String, ByVal Value As String)
        Try
            DM.Execute("INSERT OR REPLACE INTO Config (Name, Value) VALUES (@Name, " & DataMaster.GetFilterValue(Value) & ")",
                       DM.CreateParameter("@Name", DbType.String, Key))
        Catch ex As Exception
            Throw New Exception("Errore salvataggio voce di configurazione " & Key, ex)
        Finally
            DM.CloseConnection()
        End Try
    End Sub

    ''' <summary>
    ''' The Boolean is stored as the text returned by SHA.BooleanToString, through the same INSERT
    ''' OR REPLACE as the String overload.
    ''' </summary>
    Public Sub SetConfig(ByVal Key As String, ByVal Value As Boolean)
        Try
            DM.Execute("INSERT OR REPLACE INTO Config (Name, Value) VALUES (@Name, " & DataMaster.GetFilterValue(SHA.BooleanToString(Value)) & ")",
                       DM.CreateParameter("@Name", DbType.String, Key))
        Catch ex As Exception
            Throw New Exception("Errore salvataggio voce di configurazione booleana " & Key)
        Finally
            DM.CloseConnection()
        End Try
    End Sub
#End Region

#Region "DownloadBatches"
    ''' <summary>
    ''' Creates a DownloadBatches row stamped with the current local time and returns its new ID
    ''' from last_insert_rowid(). A Nothing description is stored as an empty string. The connection
    ''' is not closed here, so a caller can batch several writes on UseDM.
    ''' </summary>
    Public Function InsertDownloadBatch(ByVal IsAuto As Boolean, ByVal Description As String, Optional ByVal UseDM As DataMaster = Nothing) As Integer
        Dim uDM = If(UseDM, DM)
        If Description Is Nothing Then Description = ""

        Return uDM.ExecuteScalar("INSERT INTO DownloadBatches(DateTime, IsAuto, Description) VALUES(@DateTime, @IsAuto, @Description); SELECT last_insert_rowid();",
                                 uDM.CreateParameter("@DateTime", DbType.DateTime, Now), uDM.CreateParameter("@IsAuto", DbType.Boolean, IsAuto),
                                 uDM.CreateParameter("@Description", DbType.String, Description))
    End Function

    ''' <summary>
    ''' Writes the OK and KO device lists as the ToString results of those properties, together with
    ''' TimbCount, and returns the batch ID unchanged.
    ''' </summary>
    Public Function UpdateDownloadBatch(ByVal DownloadBatch As DownloadBatchInfo, Optional ByVal UseDM As DataMaster = Nothing) As Integer
        Dim uDM = If(UseDM, DM)
        uDM.Execute("UPDATE DownloadBatches SET OKDevices = @OKDevices, KODevices = @KODevices, TimbCount = " & DownloadBatch.TimbCount & " WHERE ID = " & DownloadBatch.ID,
                    uDM.CreateParameter("@OKDevices", DbType.String, DownloadBatch.OKDevices.ToString()), uDM.CreateParameter("@KODevices", DbType.String, DownloadBatch.KODevices.ToString()))
        Return DownloadBatch.ID
    End Function

    ''' <summary>
    ''' In SQLite, last_insert_rowid() is tracked per connection, so this is meaningful only while
    ''' the connection used for the insert is still open. The result is 0 when nothing is returned.
    ''' </summary>
    Public Function GetLastInsertedID() As Integer
        Return DM.ExecuteScalar("select last_insert_rowid();", 0)
    End Function
#End Region

#Region "Timbs"
    ''' <summary>
    ''' Created on the first UpdateTimb call with that call's DataMaster and reused by every later
    ''' call, which runs it through its own uDM.
    ''' </summary>
    Private UpdateTimbCmd As IDbCommand = Nothing

    ''' <summary>
    ''' Sets the direction and reference date of one punch by ID. Returns True when at least one row
    ''' was changed, and False for an ID that does not exist.
    ''' </summary>
    Public Function UpdateTimb(ByVal ID As Integer, ByVal Direction As TimbDirectionEnum, ByVal RefDate As Date?, Optional ByVal UseDM As DataMaster = Nothing) As Boolean
        Dim uDM = If(UseDM, DM)

        If UpdateTimbCmd Is Nothing Then
            ' @Direction has size 1 and holds the single character returned by
            ' TimbInfo.TimbDirectionEnumToChar.
            UpdateTimbCmd = uDM.CreateCommand("UPDATE Timbs SET Direction = @Direction, RefDate = @RefDate WHERE ID = @ID",
                                              uDM.CreateParameter("@Direction", DbType.String, 1, Nothing), uDM.CreateParameter("@RefDate", DbType.Date, Nothing),
                                              uDM.CreateParameter("@ID", DbType.Int32, Nothing))
        End If

        ' RefDate is a nullable date, so a Nothing value clears the stored reference date.
        DataMaster.SetParameters(UpdateTimbCmd, New ParamValue("@Direction", TimbInfo.TimbDirectionEnumToChar(Direction)), New ParamValue("@RefDate", RefDate),
                                 New ParamValue("@ID", ID))

        Return (uDM.Execute(UpdateTimbCmd) <> 0)
    End Function

    ''' <summary>
    ''' Cached in the same way as UpdateTimbCmd: built on the first InsertTimb call and reused
    ''' afterwards.
    ''' </summary>
    Private InsertTimbCmd As IDbCommand = Nothing

    ''' <summary>
    ''' Inserts one punch and returns the value of last_insert_rowid(), or 0 when nothing is
    ''' returned. OR IGNORE means a row that conflicts on a unique constraint of Timbs is not
    ''' inserted.
    ''' </summary>
    Public Function InsertTimb(ByVal DeviceID As Integer, ByVal DateTime As Date, ByVal UserID As Integer,
                               ByVal UserCode As String, ByVal FunctionKey As Byte, ByVal Type As AttendanceType,
                               ByVal WorkCode As UInteger, ByVal DownloadBatch As Integer, ByVal Direction As TimbDirectionEnum,
                               ByVal RefDate As Date?, Optional ByVal UseDM As DataMaster = Nothing) As Integer
        Dim uDM = If(UseDM, DM)

        If InsertTimbCmd Is Nothing Then
            InsertTimbCmd = uDM.CreateCommand("INSERT OR IGNORE INTO Timbs (Device, DateTime, User, UserCode, FunctionKey, Source, " &
                                              "WorkCode, ReceiveDate, Exported, DownloadBatch, Direction, RefDate) " &
                                              "VALUES(@Device, @DateTime, @User, @UserCode, @FunctionKey, @Source, " &
                                              "@WorkCode, @ReceiveDate, @Exported, @DownloadBatch, @Direction, @RefDate); select last_insert_rowid();",
                                              uDM.CreateParameter("@Device", DbType.Int32, Nothing), uDM.CreateParameter("@DateTime", DbType.DateTime, Nothing),
                                              uDM.CreateParameter("@User", DbType.Int32, Nothing), uDM.CreateParameter("@UserCode", DbType.String, Nothing),
                                              uDM.CreateParameter("@FunctionKey", DbType.Int32, Nothing), uDM.CreateParameter("@Source", DbType.Int32, Nothing),
                                              uDM.CreateParameter("@WorkCode", DbType.UInt32, Nothing), uDM.CreateParameter("@ReceiveDate", DbType.DateTime, Nothing),
                                              uDM.CreateParameter("@Exported", DbType.Boolean, False), uDM.CreateParameter("@DownloadBatch", DbType.Int32, Nothing),
                                              uDM.CreateParameter("@Direction", DbType.String, Nothing), uDM.CreateParameter("@RefDate", DbType.Date, Nothing))
        End If

        ' A DeviceID or DownloadBatch that is 0 or negative is stored as 0. ReceiveDate is always
        ' the current local time, Exported is always False, and Source stores the integer value of
        ' the AttendanceType.
        DataMaster.SetParameters(InsertTimbCmd, New ParamValue("@Device", If(DeviceID > 0, DeviceID, 0)), New ParamValue("@DateTime", DateTime), New ParamValue("@User", UserID),
                                 New ParamValue("@UserCode", UserCode), New ParamValue("@FunctionKey", FunctionKey), New ParamValue("@Source", CInt(Type)),
                                 New ParamValue("@WorkCode", WorkCode), New ParamValue("@ReceiveDate", Now), New ParamValue("@Exported", False),
                                 New ParamValue("@DownloadBatch", If(DownloadBatch > 0, DownloadBatch, 0)), New ParamValue("@Direction", TimbInfo.TimbDirectionEnumToChar(Direction)),
                                 New ParamValue("@RefDate", RefDate))

        Return uDM.ExecuteScalar(InsertTimbCmd, 0)
    End Function

    ''' <summary>
    ''' Passes each field of the TimbInfo to the overload above and stores the returned ID back in
    ''' Timb.ID before returning it.
    ''' </summary>
    Public Function InsertTimb(ByVal Timb As TimbInfo, Optional ByVal UseDM As DataMaster = Nothing) As Integer
        Timb.ID = InsertTimb(Timb.DeviceID, Timb.DateTime, Timb.UserID, Timb.UserCode, Timb.FunctionKey, Timb.Source, Timb.WorkCode, Timb.DownloadBatchID, Timb.Direction, Timb.RefDate, UseDM)
        Return Timb.ID
    End Function
#End Region

#Region "TimbEdits"
    ''' <summary>
    ''' Cached command, built on first use on DM and reused by later calls.
    ''' </summary>
    Private InsertTimbEditCmd As IDbCommand = Nothing

    ''' <summary>
    ''' Inserts or, through OR REPLACE, overwrites a punch edit and returns last_insert_rowid(), or
    ''' 0. The operation is converted with TimbEditInfo.TimbEditOperationToDB, and a TermID that is
    ''' 0 or negative is stored as 0.
    ''' </summary>
    Public Function InsertTimbEdit(ByVal OriginalID As Integer, ByVal Operation As TimbEditOperation, ByVal DateTime As Date, ByVal UserID As Integer, ByVal FunctionKey As Byte, ByVal EditDateTime As Date, Optional ByVal TermID As Integer = 0) As Integer
        If InsertTimbEditCmd Is Nothing Then
            InsertTimbEditCmd = DM.CreateCommand("INSERT OR REPLACE INTO TimbEdits (OriginalID, Operation, DateTime, User, FunctionKey, EditDateTime, Device) VALUES(@OriginalID, @Operation, @DateTime, @User, @FunctionKey, @EditDateTime, @Device); SELECT last_insert_rowid();",
                                                 DM.CreateParameter("@OriginalID", DbType.Int32, Nothing), DM.CreateParameter("@Operation", DbType.String, Nothing),
                                                 DM.CreateParameter("@DateTime", DbType.DateTime, Nothing), DM.CreateParameter("@User", DbType.Int32, Nothing),
                                                 DM.CreateParameter("@FunctionKey", DbType.Int32, Nothing), DM.CreateParameter("@EditDateTime", DbType.DateTime, Nothing),
                                                 DM.CreateParameter("@Device", DbType.Int32, Nothing))
        End If

        DataMaster.SetParameters(InsertTimbEditCmd,
                                 New ParamValue("@OriginalID", If(OriginalID = 0, 0, OriginalID)), New ParamValue("@Operation", TimbEditInfo.TimbEditOperationToDB(Operation)),
                                 New ParamValue("@DateTime", DateTime), New ParamValue("@User", UserID),
                                 New ParamValue("@FunctionKey", If(FunctionKey = 0, CByte(0), FunctionKey)), New ParamValue("@EditDateTime", EditDateTime), New ParamValue("@Device", If(TermID > 0, TermID, 0)))

        Return DM.ExecuteScalar(InsertTimbEditCmd, 0)
    End Function

    Private EditTimbEditCmd As IDbCommand = Nothing

    ''' <summary>
    ''' Rewrites every column of the TimbEdits row with this ID. The values are mapped the same way
    ''' as in InsertTimbEdit.
    ''' </summary>
    Public Sub EditTimbEdit(ByVal ID As Integer, ByVal OriginalID As Integer, ByVal Operation As TimbEditOperation, ByVal DateTime As Date, ByVal UserID As Integer, ByVal FunctionKey As Byte, ByVal EditDateTime As Date, Optional ByVal TermID As Integer = 0)
        If EditTimbEditCmd Is Nothing Then
            EditTimbEditCmd = DM.CreateCommand("UPDATE TimbEdits SET OriginalID = @OriginalID, Operation = @Operation, DateTime = @DateTime, User = @User, " &
                                               "FunctionKey = @FunctionKey, EditDateTime = @EditDateTime, Device = @Device WHERE ID = @ID;",
                                               DM.CreateParameter("@ID", DbType.Int32, Nothing), DM.CreateParameter("@OriginalID", DbType.Int32, Nothing),
                                               DM.CreateParameter("@Operation", DbType.String, Nothing), DM.CreateParameter("@DateTime", DbType.DateTime, Nothing),
                                               DM.CreateParameter("@User", DbType.Int32, Nothing), DM.CreateParameter("@FunctionKey", DbType.Int32, Nothing),
                                               DM.CreateParameter("@EditDateTime", DbType.DateTime, Nothing), DM.CreateParameter("@Device", DbType.Int32, Nothing))
        End If

        DataMaster.SetParameters(EditTimbEditCmd, New ParamValue("@OriginalID", If(OriginalID = 0, 0, OriginalID)), New ParamValue("@Operation", TimbEditInfo.TimbEditOperationToDB(Operation)),
                                 New ParamValue("@DateTime", DateTime), New ParamValue("@User", UserID), New ParamValue("@FunctionKey", If(FunctionKey = 0, CByte(0), FunctionKey)),
                                 New ParamValue("@EditDateTime", EditDateTime), New ParamValue("@ID", ID), New ParamValue("@Device", If(TermID > 0, TermID, 0)))

        DM.Execute(EditTimbEditCmd)
    End Sub

    Private DeleteTimbEditCmd As IDbCommand = Nothing

    ''' <summary>
    ''' Deletes one punch edit by ID with a cached command. An unknown ID deletes nothing.
    ''' </summary>
    Public Sub DeleteTimbEdit(ByVal ID As Integer)
        If DeleteTimbEditCmd Is Nothing Then
            DeleteTimbEditCmd = DM.CreateCommand("DELETE FROM TimbEdits WHERE ID = @ID;", DM.CreateParameter("@ID", DbType.Int32, Nothing))
        End If

        DataMaster.SetParameters(DeleteTimbEditCmd, New ParamValue("@ID", ID))

        DM.Execute(DeleteTimbEditCmd)
    End Sub

    Private DeleteTimbEditMonthCmd As IDbCommand = Nothing

    ''' <summary>
    ''' Removes one user's edits in the half-open range from StartDate up to, but not including,
    ''' EndDate. For example, 1 March to 1 April removes all of March and nothing from 1 April.
    ''' </summary>
    Public Sub DeleteTimbEditByUserDateInterval(ByVal UserID As Integer, ByVal StartDate As Date, ByVal EndDate As Date)
        If DeleteTimbEditMonthCmd Is Nothing Then
            DeleteTimbEditMonthCmd = DM.CreateCommand("DELETE FROM TimbEdits WHERE User = @UserID AND DateTime >= @StartDate AND DateTime < @EndDate;",
                                                      DM.CreateParameter("@UserID", DbType.Int32, Nothing), DM.CreateParameter("@StartDate", DbType.DateTime, Nothing),
                                                      DM.CreateParameter("@EndDate", DbType.DateTime, Nothing))
        End If

        DataMaster.SetParameters(DeleteTimbEditMonthCmd, New ParamValue("@UserID", UserID), New ParamValue("@StartDate", StartDate), New ParamValue("@EndDate", EndDate))

        DM.Execute(DeleteTimbEditMonthCmd)
    End Sub
#End Region

#Region "Mixed Timbs TimbEdits"
    ''' <summary>
    ''' Returns the earlier of the two earliest dates in Timbs and TimbEdits. DefaultValue is passed
    ''' as the fallback to both queries, so it can take part in the comparison. When the two dates
    ''' are equal, the TimbEdits value is returned, which is the same date.
    ''' </summary>
    Public Function GetMinTimbDate(ByVal DefaultValue As Date) As Date
        Dim CompareDates() As Date = New Date(1) {}

        CompareDates(0) = CDate(DM.ExecuteScalar("SELECT MIN(DateTime) FROM Timbs;", DefaultValue))
        CompareDates(1) = CDate(DM.ExecuteScalar("SELECT MIN(DateTime) FROM TimbEdits;", DefaultValue))

        If CompareDates(0) < CompareDates(1) Then Return CompareDates(0) Else Return CompareDates(1)
    End Function

    ''' <summary>
    ''' Builds a query on Timbs with only the filters that apply. A user is added when UserID is
    ''' positive, dates use a half-open range, a device is added when TermID is positive, and
    ''' workcode punches are left out unless requested. The query runs on a new DataMaster opened on
    ''' ConnectionString, so it does not use DM's connection.
    ''' </summary>
    Public Function GetTimbs(ByVal UserID As Integer, ByVal StartDate As Date?, ByVal EndDate As Date?, Optional ByVal TermID As Integer = 0, Optional ByVal IncludeWorkcodeTimbs As Boolean = False) As TimbInfoList
        Dim uDM As DataMaster = New DataMaster(ConnectionString, DataMaster.DataProviderEnum.Sqlite)
        Dim SQ As SQLSelectQuery = New SQLSelectQuery("Timbs", "*", "DateTime")

        If UserID > 0 Then SQ.WhereParams.Add("User = " & UserID)

        If StartDate.HasValue Then SQ.WhereParams.Add("DateTime >= @FromDate", "@FromDate", DbType.DateTime, StartDate.Value)

        If EndDate.HasValue Then SQ.WhereParams.Add("DateTime < @ToDate", "@ToDate", DbType.DateTime, EndDate.Value)

        If TermID > 0 Then SQ.WhereParams.Add("Device = " & TermID)

        ' By default only rows with Workcode 0 are returned.
        If Not IncludeWorkcodeTimbs Then SQ.WhereParams.Add("Workcode = 0")

        Try
            Return TimbInfoList.FromDataTable(uDM.GetDataTable(SQ.DBCommand(uDM)))
        Finally
            uDM.CloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' Holds the last statistics computed. It is rebuilt only when empty or when Refresh is
    ''' requested.
    ''' </summary>
    Private DBStatsCache As DBStatsInfo = Nothing

    ''' <summary>
    ''' Returns the cached statistics or computes them again. Computing them counts punches, edits,
    ''' active and inactive users and download batches, reads the oldest punch date (2000-01-01 when
    ''' there are none), and reads the database file size. The inactive device count is the total
    ''' number of devices minus the number of active ones.
    ''' </summary>
    Public Function GetDBStats(Optional Refresh As Boolean = False) As DBStatsInfo
        Try
            Dim FI As IO.FileInfo = New IO.FileInfo(ConfiguredDBFilename)

            If DBStatsCache Is Nothing OrElse Refresh Then
                DBStatsCache = New DBStatsInfo(DM.ExecuteScalar("SELECT COUNT(*) FROM Timbs"), DM.ExecuteScalar("SELECT DateTime FROM Timbs ORDER BY DateTime LIMIT 1", New Date(2000, 1, 1)),
                                               DM.ExecuteScalar("SELECT COUNT(*) FROM TimbEdits"), Terms.GetActiveDevices(TriState.UseDefault, TriState.UseDefault).Count,
                                               Terms.Devices.Count - Terms.GetActiveDevices(TriState.UseDefault, TriState.UseDefault).Count,
                                               DM.ExecuteScalar("SELECT COUNT(*) FROM Users WHERE Active <> 0"), DM.ExecuteScalar("SELECT COUNT(*) FROM Users WHERE Active = 0"),
                                               DM.ExecuteScalar("SELECT COUNT(*) FROM DownloadBatches"), FI.Length)
            End If

            Return DBStatsCache
        Finally
            DM.CloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' Returns punches for all users, without workcode punches.
    ''' </summary>
    Public Function GetTimbs(ByVal StartDate As Date?, ByVal EndDate As Date?, Optional ByVal TermID As Integer = 0) As TimbInfoList
        Return GetTimbs(0, StartDate, EndDate, TermID, False)
    End Function

    Public Function GetUserTimbEdits(ByVal UserID As Integer, ByVal StartDate As Date, ByVal EndDate As Date, Optional ByVal TermID As Integer = 0) As TimbEditInfoList
        Dim uDM As DataMaster = New DataMaster(ConnectionString, DataMaster.DataProviderEnum.Sqlite)

        Dim Cmd As IDbCommand = uDM.CreateCommand("SELECT * FROM TimbEdits WHERE " & If(UserID > 0, "User = @UserID AND ", "") & "DateTime >= @FromDate AND DateTime < @ToDate " & If(TermID > 0, " AND (OriginalID > 0 OR Device = " & TermID & ") ", "") & "ORDER BY DateTime;",
               uDM.CreateParameter("@FromDate", DbType.DateTime, Nothing), uDM.CreateParameter("@ToDate", DbType.DateTime, Nothing))

        If UserID > 0 Then Cmd.Parameters.Add(uDM.CreateParameter("@UserID", DbType.Int32, Nothing))

        DataMaster.SetParameters(Cmd, New ParamValue("@FromDate", StartDate), New ParamValue("@ToDate", EndDate))
        If UserID > 0 Then DataMaster.SetParameter(Cmd, "@UserID", UserID)

        Try
            Return TimbEditInfoList.FromDataTable(uDM.GetDataTable(Cmd))
        Finally
            uDM.CloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' Finds the user's latest punch strictly before NextTimbDateTime that has both Direction and
    ''' RefDate set. Ties on DateTime are broken by the higher ID. Returns Nothing when there is
    ''' none. The Static command is built with the DataMaster of the first call, and the connection
    ''' is closed only when the module's DM was used.
    ''' </summary>
    Public Function GetUserLastAutoShiftTimb(ByVal UserID As Integer, ByVal NextTimbDateTime As Date, Optional ByVal UseDM As DataMaster = Nothing) As TimbInfo
        Dim uDM = If(UseDM, DM)

        Static LastAutoShiftTimbCmd As IDbCommand = uDM.CreateCommand("SELECT * FROM Timbs WHERE User = @UserID AND DateTime < @NextTimbDate AND Direction IS NOT NULL AND RefDate IS NOT NULL " &
                                                                      "ORDER BY DateTime DESC, ID DESC LIMIT 1;",
                                                                      uDM.CreateParameter("@UserID", DbType.Int32, Nothing),
                                                                      uDM.CreateParameter("@NextTimbDate", DbType.DateTime, Nothing))

        DataMaster.SetParameters(LastAutoShiftTimbCmd, New ParamValue("@UserID", UserID), New ParamValue("@NextTimbDate", NextTimbDateTime))

        Dim DR As DataRow

        Try
            DR = uDM.GetDataRow(LastAutoShiftTimbCmd)

            If DR IsNot Nothing Then Return TimbInfo.FromDataRow(DR) Else Return Nothing
        Finally
            If UseDM Is Nothing Then uDM.CloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' Returns edits for all users in the range.
    ''' </summary>
    Public Function GetUserTimbEdits(ByVal StartDate As Date, ByVal EndDate As Date, Optional ByVal TermID As Integer = 0) As TimbEditInfoList
        Return GetUserTimbEdits(0, StartDate, EndDate, TermID)
    End Function
#End Region

#Region "Maintenance"
    ''' <summary>
    ''' Copies the database to a .backup file, runs VACUUM, then deletes the copy. Returns True on
    ''' success and False on any error. In automatic mode errors are only logged. In interactive
    ''' mode a wait dialog is shown, errors go to ElabEx, and the size saved is shown at the end.
    ''' </summary>
    Public Function SecureCompactDB(ByVal IsAuto As Boolean) As Boolean
        Dim BackupCopy As String = Nothing, NeedsRecover As Boolean = False
        Dim LenBefore As Long, LenAfter As Long

        Try
            Using WD As WaitDialog = New WaitDialog(MainFrm)
                WD.Title = "Compattazione database"
                WD.ProgressMax = 2
                WD.Status = "Avvio compattazione in corso..."
                If Not IsAuto Then WD.Show()

                AddLog(EventType.Info, "Inizio compattazione DB...")
                ' The connection is closed before the file is checked and copied, so the copy is
                ' taken with no connection open through DM.
                DM.CloseConnection()

                If Not IO.File.Exists(ConfiguredDBFilename) Then
                    Throw New IO.FileNotFoundException("Il database """ & ConfiguredDBFilename & """ non è stato trovato")
                End If

                LenBefore = (New IO.FileInfo(ConfiguredDBFilename).Length)
                ' Ora faccio il backup
                BackupCopy = ConfiguredDBFilename & ".backup"

                ' A backup file that is still present means an earlier run stopped between copy
                ' and delete. Refusing here keeps that copy from being overwritten by the copy
                ' below, which is allowed to overwrite.
                If IO.File.Exists(BackupCopy) Then
                    Throw New ApplicationException("Una precedente compattazione è andata in errore: non è possibile effettuarne un'altra. Contattare l'assistenza tecnica")
                End If

                AddLog(EventType.Info, "Backup di sicurezza DB in " & BackupCopy & "...")

                IO.File.Copy(ConfiguredDBFilename, BackupCopy, True)
                ' NeedsRecover becomes True only once the copy exists, so the error message
                ' mentions the backup only when there is one.
                WD.ProgressIncrease() : NeedsRecover = True

                AddLog(EventType.Info, "completato.")
                WD.Status = "Compattazione database..."

                AddLog(EventType.Info, "Compattazione...")
                ' VACUUM rebuilds the database file. The connection is closed right after, so the
                ' file length below is read once the rebuild has finished.
                DM.Execute("vacuum;")
                DM.CloseConnection()

                LenAfter = New IO.FileInfo(ConfiguredDBFilename).Length

                WD.ProgressIncrease()

                AddLog(EventType.Info, "completato.")

                ' rimuovo il backup
                If NeedsRecover Then
                    AddLog(EventType.Info, "Rimozione backup...")
                    IO.File.Delete(BackupCopy)
                    AddLog(EventType.Info, "completato.")
                End If

                ' The three sizes are formatted with SHA.GetByteSize. For example, a file going
                ' from 10 MB to 7 MB reports 3 MB freed.
                If Not IsAuto Then MessageBox.Show(String.Format("Il database è passato da {0} a {1}, eliminati {2} non più necessari.", SHA.GetByteSize(LenBefore),
                                                                 SHA.GetByteSize(LenAfter), SHA.GetByteSize(LenBefore - LenAfter)),
                                 "Compattazione conclusa con successo", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Return True
            End Using
        Catch ex As Exception
            ' When the copy was made, the message gives its path. The copy is left on disk, so
            ' later runs refuse to compact until it has been dealt with.
            Dim Str As String = "Errore compattazione database" & If(NeedsRecover, ". E' stata effettuata una copia di backup da ripristinare manualmente con nome " & BackupCopy &
                                                                     ". Contattare l'assistenza.", "")

            If IsAuto Then
                AddLog(EventType.Error, Str, ex)
            Else
                ElabEx(ex, Str)
            End If

            Return False
        Finally
            DM.CloseConnection()
        End Try
    End Function
#End Region
End Module
