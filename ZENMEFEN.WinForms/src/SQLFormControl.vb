' Builds a data-entry form at run time from an XML definition, then saves it by running the SQL
' actions listed in that same XML inside one transaction. LoadXML must run first: it sets MainNode
' and NM, rebuilds the labels and field objects, and lays them out top to bottom using
' LastPositionY and CaptionMaxWidth. ValidateForm checks every field, then lets the host veto
' through CustomValidate. OK turns each action element into an SqlCommand, expanding its text
' through Eval and filling its parameters from field properties, variables or literal text.
' Variables are looked up in the Variables dictionary first and then through the VariableRequest
' event, and scalar query results are written back into that dictionary for later actions to use.
Imports System.Xml
Imports ZENMEFEN.Data

Public Class SQLFormControl

    ''' <summary>
    ''' Root SQLForm element of the last loaded document; OK reads the Actions element from it, so
    ''' OK before LoadXML dereferences Nothing.
    ''' </summary>
    Private MainNode As XmlNode
    ''' <summary>
    ''' Rebuilt for each document because an XmlNamespaceManager is bound to that document's
    ''' NameTable; every XPath query here uses its "ns" prefix.
    ''' </summary>
    Private NM As XmlNamespaceManager

    ''' <summary>
    ''' Keyed by each field's Name attribute; Add throws on a duplicate name. Caption measurement,
    ''' control creation and validation all walk this collection in its enumeration order.
    ''' </summary>
    Public Fields As New Dictionary(Of String, SQLFormField)
    ''' <summary>
    ''' Next free vertical position in pixels; each label moves it to the label's bottom plus 10,
    ''' and it is reset to 10 on every load.
    ''' </summary>
    Public LastPositionY As Integer = 10
    Public CaptionMaxWidth As Integer = 0
    ''' <summary>
    ''' Declared WithEvents so ParamField_ParamValueRequest receives its requests; Eval replaces the
    ''' instance on every call.
    ''' </summary>
    Protected WithEvents ParamField As ParamField

    Public ConnectionString As String = Nothing
    ''' <summary>
    ''' The reference is read-only but the contents are not: OK stores scalar results here, and
    ''' GetVariableValue checks it before asking the host.
    ''' </summary>
    Public ReadOnly Variables As New Dictionary(Of String, Object)

    ''' <summary>Carica le definizioni XML del modulo da file</summary>
    Sub LoadXML(ByVal XMLFilename As String)
        ' XmlDocument.Load throws on a missing file or malformed XML before any existing control
        ' is touched.
        Dim XMLDoc As New XmlDocument
        XMLDoc.Load(XMLFilename)
        LoadXML(XMLDoc)
    End Sub

    ''' <summary>Carica le definizioni XML del modulo</summary>
    Sub LoadXML(ByVal XMLDoc As XmlDocument)

        ' Paired with ResumeLayout in the Finally block, so layout resumes even when a field
        ' definition throws partway through.
        Me.SuspendLayout()
        Try
            Me.Fields.Clear()
            ' Copying the collection into an array first lets the loop dispose each old control
            ' without enumerating the live Controls collection; with no controls the bounds give
            ' an empty array.
            Dim OldControls(Me.Controls.Count - 1) As Control
            Me.Controls.CopyTo(OldControls, 0)
            Me.Controls.Clear()
            For Each OldControl As Control In OldControls
                OldControl.Dispose()
            Next
            Me.LastPositionY = 10
            Me.CaptionMaxWidth = 0

            'qualifica i namespace per via dello schema XML
            NM = New XmlNamespaceManager(XMLDoc.NameTable)
            NM.AddNamespace("ns", "http://www.formdefs.example/SQLForm.xsd")

            ' Returns Nothing when the root element is not SQLForm in the namespace above, and the
            ' next query then throws inside the Try.
            Me.MainNode = XMLDoc.SelectSingleNode("ns:SQLForm", NM)

            Dim CurNode, FieldNode As XmlNode
            Dim CurField As SQLFormField
            Dim NodeName As String

            'Titolo
            CurNode = Me.MainNode.SelectSingleNode("ns:Title", NM)
            ' The title is shown only when Visible is explicitly true; a missing attribute
            ' defaults to False and hides it.
            If Not CurNode Is Nothing AndAlso XML.GetXMLAttributeBoolValue(CurNode, "Visible", False) Then
                Dim l As New Label
                With l
                    .Left = 10
                    .Top = Me.LastPositionY
                    .Height = 20
                    .Width = Me.Width - 20
                    .TextAlign = ContentAlignment.TopCenter
                    .BackColor = SystemColors.ActiveCaption
                    .ForeColor = SystemColors.ActiveCaptionText
                    .Text = CurNode.InnerText
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                    ' Read inside the With block, so Bottom is Top plus 20: a title placed at 10
                    ' moves LastPositionY to 40.
                    Me.LastPositionY = .Bottom + 10
                End With
                Me.Controls.Add(l)
            End If

            'Descrizione modulo
            CurNode = Me.MainNode.SelectSingleNode("ns:Description", NM)
            If Not CurNode Is Nothing AndAlso XML.GetXMLAttributeBoolValue(CurNode, "Visible", False) Then
                Dim s As SizeF

                'misura altezza necessaria (potrebbe essere multilinea)
                Using g As Graphics = Graphics.FromHwnd(Me.Handle)
                    ' Wraps the text at the label's width (control width minus 20) to get the
                    ' height multi-line text needs; reading Handle creates the window handle if it
                    ' does not exist yet.
                    s = g.MeasureString(CurNode.InnerText & "..", Me.Font, Me.Width - 20)
                End Using

                Dim l As New Label
                With l
                    .Left = 10
                    .Top = Me.LastPositionY
                    ' A measured height of 34 gives a 44-pixel label; anything under 20 gets the
                    ' 20-pixel minimum.
                    If s.Height < 20 Then
                        .Height = 20
                    Else
                        .Height = s.Height + 10
                    End If
                    .Width = Me.Width - 20
                    .TextAlign = ContentAlignment.TopLeft
                    .BackColor = SystemColors.Info
                    .ForeColor = SystemColors.InfoText
                    .Text = CurNode.InnerText
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                    Me.LastPositionY = .Bottom + 10
                End With
                Me.Controls.Add(l)
            End If

            'Campi della form
            CurNode = Me.MainNode.SelectSingleNode("ns:Form", NM)
            ' The Form element is required. Every child node goes through the Select below, so a
            ' non-element child such as an XML comment reaches Case Else and aborts the load.
            For Each FieldNode In CurNode.ChildNodes
                NodeName = FieldNode.Name
                ' Drops any prefix, so "ns:TextBox" becomes "TextBox", which then matches
                ' case-insensitively.
                If NodeName.IndexOf(":") >= 0 Then NodeName = NodeName.Substring(NodeName.IndexOf(":") + 1)

                Select Case NodeName.ToUpper()
                    Case "TEXTBOX" : CurField = New SQLFormTextBox(FieldNode, Me)
                    Case "COMBOBOX" : CurField = New SQLFormComboBox(FieldNode, Me)
                    Case "BROWSABLETEXTBOX" : CurField = New SQLFormBrowsableTextBox(FieldNode, Me)
                    Case Else
                        Throw New ApplicationException("Tipo di campo in SQLForm non previsto: " & FieldNode.Name)
                End Select
                ' The field object is built before this Add, so a missing Name attribute or a
                ' duplicate name throws here.
                Me.Fields.Add(FieldNode.Attributes("Name").Value, CurField)
            Next

            'valuta posizione dei campi
            Dim f As Integer
            Using g As Graphics = Graphics.FromHwnd(Me.Handle)
                For Each CurField In Me.Fields.Values
                    ' Captions wrap at four fifths of the control width, for example 400 pixels
                    ' when the width is 500. The Single width is converted to an Integer before it
                    ' is compared.
                    f = g.MeasureString(CurField.Caption, Me.Font, Me.Width - Me.Width / 5).Width
                    If f > Me.CaptionMaxWidth Then Me.CaptionMaxWidth = f
                Next
            End Using

            'crea i controlli dei campi
            For Each CurField In Me.Fields.Values
                ' Runs only after the previous loop has set CaptionMaxWidth from every caption, so
                ' the final value is in place before any field control is created.
                CurField.CreateControl()
            Next

        Finally
            Me.ResumeLayout(True)
        End Try
    End Sub

    ''' <summary>
    ''' Friend, so that field classes in this assembly can pass a browse request to the host through
    ''' the FieldBrowse event.
    ''' </summary>
    Friend Sub RaiseFieldBrowse(ByVal Field As SQLFormField)
        RaiseEvent FieldBrowse(Me, New FieldBrowseEventArgs(Field))
    End Sub

    Class CancellableEventArgs : Inherits EventArgs
        ''' <summary>
        ''' A CustomValidate handler sets this to True to make ValidateForm return False.
        ''' </summary>
        Public Cancel As Boolean = False
    End Class

    Class SQLFormFieldEventArgs : Inherits EventArgs
        Public Field As SQLFormField
        Friend Sub New(ByVal Field As SQLFormField)
            Me.Field = Field
        End Sub
    End Class

    Class VariableRequestEventArgs : Inherits EventArgs
        Public ReadOnly VariableName As String
        ''' <summary>
        ''' Left as Nothing by a handler that does not know the variable; GetVariableValue then
        ''' falls back to its default. Supplied values arrive as strings.
        ''' </summary>
        Public Value As String
        Friend Sub New(ByVal VariableName As String)
            Me.VariableName = VariableName
        End Sub
    End Class

    Class FieldBrowseEventArgs : Inherits EventArgs
        Public ReadOnly Field As SQLFormField
        Friend Sub New(ByVal Field As SQLFormField)
            Me.Field = Field
        End Sub
    End Class

    Public Event CustomValidate(ByVal sender As Object, ByVal e As CancellableEventArgs)
    Public Event VariableRequest(ByVal sender As Object, ByVal e As VariableRequestEventArgs)
    Public Event FieldBrowse(ByVal sender As Object, ByVal e As FieldBrowseEventArgs)

    Public Function Cancel() As Boolean
        Return True
    End Function

    Private Sub AddCommandParameters(ByVal CMD As System.Data.SqlClient.SqlCommand, ByVal ActionNode As XmlNode)
        ' Each Param element's first child decides the value source, and its Name attribute
        ' becomes the parameter name (empty when missing). NM must already be set by LoadXML.
        For Each ParamNode As XmlNode In ActionNode.SelectNodes("ns:Param", NM)
            Dim ValueNode As XmlNode = ParamNode.ChildNodes(0)
            Dim NewParam As SqlClient.SqlParameter

            Select Case ValueNode.Name.ToUpper
                Case "FIELDVALUE"

                    'risolve il valore del parametro
                    Dim FieldValue As String() = ValueNode.InnerText.Split(".")

                    'nome + valore di default
                    If FieldValue.Length = 1 Then
                        ReDim Preserve FieldValue(1)
                        FieldValue(1) = "Text"
                    End If

                    'esiste una proprietà implicita?
                    If FieldValue.Length <> 2 Then Throw New ApplicationException("Formato valore parametro FieldValue '" & XML.GetXMLAttributeValue(ParamNode, "Name", "") & "' non valido")

                    'trova campo e valore
                    Dim CurField As SQLFormField
                    Dim ValueObj As Object

                    If Me.Fields.ContainsKey(FieldValue(0)) Then
                        CurField = Me.Fields(FieldValue(0))

                        ' The property name is matched case-insensitively; an unknown property or
                        ' a missing field raises an ApplicationException that aborts OK.
                        Select Case FieldValue(1).ToUpper
                            Case "ID" : ValueObj = CurField.ID
                            Case "VALUE" : ValueObj = CurField.Value
                            Case "TEXT" : ValueObj = CurField.Text
                            Case "TAG" : ValueObj = CurField.Tag
                            Case "INITIALVALUE" : ValueObj = CurField.InitialValue
                            Case "CAPTION" : ValueObj = CurField.Caption
                            Case Else : Throw New ApplicationException("Richiesta proprietà " & FieldValue(1) & " del campo '" & XML.GetXMLAttributeValue(ParamNode, "Name", "") & "' non corretta")
                        End Select

                    Else
                        Throw New ApplicationException("Campo '" & FieldValue(0) & "' non trovato")

                    End If

                    NewParam = New SqlClient.SqlParameter(XML.GetXMLAttributeValue(ParamNode, "Name", ""), ValueObj)
                Case "VARIABLE"
                    ' A variable that neither the dictionary nor a VariableRequest handler
                    ' supplies becomes DBNull, so it is sent to SQL as NULL.
                    NewParam = New SqlClient.SqlParameter(XML.GetXMLAttributeValue(ParamNode, "Name", ""), Me.GetVariableValue(ValueNode.InnerText, DBNull.Value))

                Case "FIXEDVALUE"
                    ' Literal values are always passed as strings, whatever the column type.
                    NewParam = New SqlClient.SqlParameter(XML.GetXMLAttributeValue(ParamNode, "Name", ""), ValueNode.InnerText)
                Case Else
                    Throw New ApplicationException("Tipo di valore per il parametro " & XML.GetXMLAttributeValue(ParamNode, "Name", "<senza nome>") & " non consentito:  " & ValueNode.Name)
            End Select

            CMD.Parameters.Add(NewParam)
        Next
    End Sub

    ''' <summary>Richiede al container il valore della variabile indicata</summary>
    Public Function GetVariableValue(ByVal VariableName As String, ByVal DefaultValue As Object) As Object
        ' A value in the local dictionary wins, and handlers are not consulted for it.
        If Me.Variables.ContainsKey(VariableName) Then
            Return Me.Variables(VariableName)
        End If

        Dim args As New VariableRequestEventArgs(VariableName)
        RaiseEvent VariableRequest(Me, args)
        ' Only Nothing counts as missing: an empty string set by a handler is returned unchanged.
        If args.Value Is Nothing Then Return DefaultValue
        Return args.Value
    End Function

    ''' <summary>
    ''' Effettua la validazione del modulo
    ''' <param name="ShowErrors">Serve per decidere se mostrare o meno gli errori</param>
    ''' </summary>
    Public Function ValidateForm(ByVal ShowErrors As Boolean) As Boolean
        Dim CurField, FirstErrorField As SQLFormField
        FirstErrorField = Nothing

        ' Every field is validated, even after an error is found; a non-Nothing result from
        ' Validate marks an error, and only the first failing field gets focus.
        For Each CurField In Me.Fields.Values
            If Not CurField.Validate() Is Nothing AndAlso FirstErrorField Is Nothing Then FirstErrorField = CurField
        Next

        If Not FirstErrorField Is Nothing Then FirstErrorField.Control.Focus()

        Dim CustomValidationArgs As New CancellableEventArgs
        ' Raised even when fields have already failed. A Cancel forces False; otherwise the result
        ' depends only on the field checks.
        RaiseEvent CustomValidate(Me, CustomValidationArgs)
        If CustomValidationArgs.Cancel Then Return False

        Return FirstErrorField Is Nothing
    End Function

    ''' <summary>Conferma il modulo (salva i dati)</summary>
    ''' <param name="HandleExceptions">Indica a chi chiama se sono previste eccezioni in caso di errore (default) oppure no</param>
    ''' <returns>True se il salvataggio ha avuto successo, False altrimenti</returns>
    Public Function OK(Optional ByVal HandleExceptions As Boolean = True, _
                       Optional ByVal DataMaster As DataMaster = Nothing) As Boolean
        Dim Action, ActionNode As XmlNode
        Dim ActionCount As Integer = 1
        Dim ActionDesc As String = "" 'serve per descrivere l'azione in eventuali messaggi di errore
        Dim DM As DataMaster    ' Data Manager usato dai moduli da eseguire

        ' The connection string is required even when a DataMaster is supplied, because this check
        ' comes first.
        If Me.ConnectionString Is Nothing Then Throw New ApplicationException("Non è stata impostata la stringa di connessione dell'oggetto SQLForm!")

        If DataMaster Is Nothing Then
            DM = New DataMaster(Me.ConnectionString, DataMaster.DataProviderEnum.SqlClient, 30)
        Else
            DM = DataMaster     'usa il DataMaster fornito
        End If

        Try
            'lancia le transazioni (riutilizza l'ultima connessione aperta se esistente)
            DM.CreateTransaction()

            ActionNode = Me.MainNode.SelectSingleNode("ns:Actions", NM)
            For Each Action In ActionNode.ChildNodes
                ' Non-element children are skipped but still increment ActionCount, so a comment
                ' between two commands makes the second one "cmd n.3" in error messages.
                If Action.NodeType = XmlNodeType.Element Then

                    'leggi descrizione comando
                    ActionDesc = XML.GetXMLAttributeValue(Action, "Descr", "")
                    If ActionDesc = "" Then
                        ActionDesc = XML.GetXMLAttributeValue(Action, "CommandText", "")
                    End If

                    ' With no Descr and CommandText "DELETE FROM T", the first action is described
                    ' as "cmd n.1 DELETE FROM T".
                    ActionDesc = "cmd n." & ActionCount & " " & ActionDesc

                    Select Case Action.Name.ToUpper
                        Case "SQLCOMMAND"
                            ' The command text goes through Eval first, so its placeholders are
                            ' replaced before any parameter is added.
                            Dim CMD As SqlClient.SqlCommand = DM.CreateCommand(Me.Eval(XML.GetXMLAttributeValue(Action, "CommandText", "")))
                            AddCommandParameters(CMD, Action)
                            Try
                                DM.Execute(CMD)
                            Catch ex As Exception
                                ' FailOnError defaults to True. When it is False, the error is
                                ' swallowed and the next action runs in the same transaction.
                                If XML.GetXMLAttributeBoolValue(Action, "FailOnError", True) Then
                                    Throw New ApplicationException("Errore esecuzione comando " & ActionDesc, ex)
                                End If
                            End Try

                        Case "SQLEXECSCALAR"
                            'carica i parametri
                            Dim AssignVariableName As String = XML.GetXMLAttributeValue(Action, "DestVariableName", Nothing)
                            Dim CMD As SqlClient.SqlCommand = DM.CreateCommand(Me.Eval(XML.GetXMLAttributeValue(Action, "CommandText", "")))
                            AddCommandParameters(CMD, Action)
                            Dim v As Object

                            Try
                                v = DM.ExecuteScalar(CMD)

                                'tratta il risultato
                                If Not v Is Nothing Then
                                    'deve essere assegnato il risultato della query ad una variabile
                                    If Me.Variables.ContainsKey(AssignVariableName) Then Me.Variables.Remove(AssignVariableName)
                                    ' Replaces any earlier value, so later actions can read the
                                    ' result through Variable parameters or Eval placeholders. A
                                    ' Nothing result leaves the existing value in place.
                                    Me.Variables.Add(AssignVariableName, v)
                                End If
                            Catch ex As Exception
                                If XML.GetXMLAttributeBoolValue(Action, "FailOnError", True) Then
                                    Throw New ApplicationException("Errore esecuzione comando " & ActionDesc, ex)
                                End If
                            End Try

                        Case Else
                            Throw New ApplicationException("Tipo di azione '" & Action.Name & "' non supportata!")
                    End Select

                End If
                ActionCount += 1
            Next

            ' Commits only after every action has run; any exception above, including an
            ' unsupported action name, goes to the rollback below.
            DM.CommitTransaction()
            Return True

        Catch ex As Exception
            DM.RollBackTransaction()
            ' True shows the error and returns False; False rethrows the original exception with
            ' its stack intact.
            If HandleExceptions Then
                FriendlyException.Show(ex, "Errore conferma modulo, nessuna informazione è stata salvata", "Errore salvataggio dati SQLForm")
                Return False
            Else
                Throw
            End If
        Finally
            ' Closes the connection in every case, including a DataMaster supplied by the caller.
            DM.CloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' Converte i parametri all'interno del testo ricevuto
    ''' </summary>
    Public Function Eval(ByVal VarText As String) As String
        ' The instance is stored in the WithEvents field so that any ParamValueRequest raised
        ' while ToString builds the text is answered by ParamField_ParamValueRequest.
        Me.ParamField = New ParamField(VarText)
        Return Me.ParamField.ToString()
    End Function


    Private Sub SQLFormControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only in the designer, three sample controls are stacked 10 pixels apart as a preview; at
        ' run time Load adds nothing.
        If Me.DesignMode Then
            Dim t As New TextBox
            Dim c As New ComboBox
            Dim m As New BrowsableTextbox

            t.Location = New Point(10, 10)
            t.Size = New Size(Me.Width - 20, 20)
            t.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            t.Text = "Casella di testo"
            Me.Controls.Add(t)

            c.Location = New Point(10, t.Bottom + 10)
            c.Size = New Size(Me.Width - 20, 20)
            c.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            c.Text = "Casella combinata"
            Me.Controls.Add(c)

            m.Location = New Point(10, c.Bottom + 10)
            m.Size = New Size(Me.Width - 20, 20)
            m.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            m.Text = "Casella sfogliabile"
            Me.Controls.Add(m)
        End If
    End Sub

    Private Sub ParamField_ParamValueRequest(ByVal sender As Object, ByVal e As ParamField.ParamValueRequestEventArgs) Handles ParamField.ParamValueRequest
        ' NOW and USERNAME are matched case-insensitively and take priority over any variable with
        ' the same name; every other name goes through GetVariableValue with Nothing as the
        ' default.
        Select Case e.Name.ToUpper
            Case "NOW" : e.Value = Now
            Case "USERNAME" : e.Value = My.User.Name
            Case Else : e.Value = Me.GetVariableValue(e.Name, Nothing)
        End Select
    End Sub

End Class
