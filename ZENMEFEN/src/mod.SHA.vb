Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml

''' <summary>
''' Gathers shared helpers for a Windows Forms and ADO.NET application: string, number and date
''' formatting, file-based SOAP and binary serialization, reflection-driven serialization of named
''' members, diagnostic dumps of exceptions, commands, rows and tables, and batch changes to
''' controls. All members are Shared. The only shared field is the symbol table that TimeSpanFormat
''' indexes by plurality, symbol style and unit. Several path, version and resource helpers go
''' through GetCallingAssembly, so the assembly that makes the call decides the folder or manifest
''' used. ExceptionToString and GetExceptionMessage first ask PWCallBack.Instance for custom text
''' and use their own layout only when it returns Nothing.
''' </summary>
Public Class SHA

	'''<summary>Recupera un attributo dichiarato in un Nodo XML.</summary>
	'''<param name="Node">Nodo XML da cui prelevare l'attributo</param>
	'''<param name="AttributeName">Nome dell'attributo</param>
	'''<param name="DefaultValue">Valore di default da restituire in caso l'attributo non sia specificato</param>
	'''<returns>DefaultValue se l'attributo non è specificato, altrimenti il valore dichiarato</returns>
	<System.Obsolete("Usare ZENMEFEN.XML.GetXMLAttributeValue")> _
	Public Shared Function xmlGetAttribute(ByVal Node As XmlNode, ByVal AttributeName As String, ByVal DefaultValue As String) As String
		Return XML.GetXMLAttributeValue(Node, AttributeName, DefaultValue)
	End Function

	''' <summary>
	''' Boolean counterpart of xmlGetAttribute, kept only as a forwarder to
	''' XML.GetXMLAttributeBoolValue, so how the default applies is decided entirely by that method.
	''' </summary>
	<System.Obsolete("Usare ZENMEFEN.XML.GetXMLAttributeBoolValue")> _
	Public Shared Function xmlGetBoolAttribute(ByVal Node As XmlNode, ByVal AttributeName As String, ByVal DefaultValue As Boolean) As Boolean
		Return XML.GetXMLAttributeBoolValue(Node, AttributeName, DefaultValue)
	End Function

	''' <summary>Conta quante volte è presente un carattere all'interno di una stringa.</summary>
	''' <param name="vString">Stringa nella quale contare i caratteri.</param>
	''' <param name="vChar">Carattere da contare</param>
	''' <param name="ToPos">Se specificato, considera solo la sottostringa che va dal primo carattere a
	''' quello in posizione ToPos compreso.</param>
	''' <returns>Il numero di volte in cui il carattere vChar è presente all'interno della stringa vString.</returns>
	''' <remarks>0 se vChar non è presente in vString.</remarks>
	<System.Obsolete("Usare SubStringCount")> _
	Public Shared Function StringCharCount(ByVal vString As String, ByVal vChar As Char, Optional ByVal ToPos As Integer = -1) As Integer
		' -1 is the sentinel for the whole string. Any other ToPos goes to the bounded
		' SubStringCount overload, where a match counts only if it starts at or before ToPos
		' (0-based). For example, "a,b,c" with ',' and ToPos 2 gives 1.
		If ToPos = -1 Then
			StringCharCount = SubStringCount(vString, CStr(vChar))
		Else
			StringCharCount = SubStringCount(vString, CStr(vChar), ToPos)
		End If
	End Function

	''' <summary>
	''' Replaces each placeholder made of a key upper-cased between percent signs with that key's
	''' value. Str is ByRef, so the caller's variable is rewritten as well as returned. Example: an
	''' entry city→Rome turns "In %CITY%" into "In Rome", while "%city%" in the text is left alone
	''' because Replace is case-sensitive.
	''' </summary>
	<System.Obsolete("Use ZENMEFEN.ParamField")> _
	Public Shared Function StringEvalVariables(ByRef Str As String, ByRef Variables As Specialized.StringDictionary) As String
		Dim Variable As DictionaryEntry
		For Each Variable In Variables
			Str = Str.Replace("%" & CStr(Variable.Key).ToUpper & "%", CStr(Variable.Value))
		Next
		Return Str
	End Function

	''' <summary>
	''' Returns the index of the first item whose first SubItemsToMatch.Length subitems equal the
	''' given texts position by position, with subitem 0 being the item text. Comparison is
	''' optionally on trimmed values. Each item must have at least that many subitems. With no
	''' values passed, the first item matches at once.
	''' </summary>
	<System.Obsolete("Use shared methods of ZENMEFEN.ListView")> _
	Public Shared Function SearchListView(ByVal ListView As System.Windows.Forms.ListView, _
	  ByVal TrimSearch As Boolean, _
	  ByVal ParamArray SubItemsToMatch() As String) As Integer
		Dim n As Integer, i As Integer, SubItemsColl As ListViewItem.ListViewSubItemCollection
		Dim Match As Boolean
		For n = 0 To ListView.Items.Count - 1
			SubItemsColl = ListView.Items(n).SubItems
			Match = True
			For i = 0 To SubItemsToMatch.Length - 1
				If TrimSearch Then
					' Continue For moves on to the next column; only a mismatch reaches the lines
					' below, which mark the row as failed and leave the inner loop.
					If SubItemsToMatch(i).Trim = SubItemsColl(i).Text.Trim Then Continue For
				Else
					If SubItemsToMatch(i) = SubItemsColl(i).Text Then Continue For
				End If
				Match = False
				Exit For
			Next i
			If Match Then Return n
			SubItemsColl = Nothing
		Next n
		Return -1 'Ocio che funziona solo se -1 nn è valore valido di indice 
	End Function

	<System.Obsolete("Utilizzare IsNull")> _
	Public Shared Function IfNull(ByVal Value As Object, ByVal ValueIfNull As Object) As Object
		Return IsNull(Value, ValueIfNull)
	End Function

	''' <summary>
	''' Replaces each lowercase accented Italian vowel with the plain vowel plus an apostrophe, so
	''' "perché può" becomes "perche' puo'". Uppercase accented letters are not covered.
	''' </summary>
	<System.Obsolete("E' consigliato usare una codifica!")> _
	Public Shared Function ConvertITAtoASCII(ByVal ITAString As String) As String
		Return ITAString.Replace("à", "a'").Replace("ò", "o'").Replace("ù", "u'").Replace("è", "e'").Replace("é", "e'").Replace("ì", "i'")
	End Function

	''' <summary>
	''' Writes o to FileName through a SoapFormatter, replacing any existing file (FileMode.Create).
	''' The stream is closed in Finally whether or not serialization fails, and any exception goes
	''' on to the caller.
	''' </summary>
	Public Shared Sub SOAPSerialize(ByVal FileName As String, ByVal o As Object)
		Dim s As FileStream = Nothing
		Try
			s = New FileStream(FileName, FileMode.Create)
			Dim f As New SoapFormatter(Nothing, New StreamingContext(StreamingContextStates.File))
			f.Serialize(s, o)
		Catch ex As Exception
			Throw ex
		Finally
			If s IsNot Nothing Then s.Close()
		End Try
	End Sub
	''' <summary>
	''' Reads back a graph written by SOAPSerialize. The file must already exist (FileMode.Open),
	''' and the stream is closed in Finally even when Deserialize throws.
	''' </summary>
	Public Shared Function SOAPDeserialize(ByVal FileName As String) As Object
		Dim s As FileStream = Nothing
		Try
			s = New FileStream(FileName, FileMode.Open)
			Dim f As New SoapFormatter(Nothing, New StreamingContext(StreamingContextStates.File))
			Return f.Deserialize(s)
		Catch ex As Exception
			Throw ex
		Finally
			If s IsNot Nothing Then s.Close()
		End Try
	End Function

	''' <summary>
	''' ContextObject travels in StreamingContext.Context, so ISerializable constructors and
	''' serialization callbacks in the graph can read it from their context argument. The File state
	''' marks the context as file persistence.
	''' </summary>
	Public Shared Sub BinarySerialize(ByVal FileName As String, ByVal o As Object, ByVal ContextObject As Object)
		Dim s As FileStream = Nothing
		Try
			s = New FileStream(FileName, FileMode.Create)
			Dim f As New BinaryFormatter(Nothing, New StreamingContext(StreamingContextStates.File, ContextObject))
			f.Serialize(s, o)
		Catch ex As Exception
			Throw ex
		Finally
			If s IsNot Nothing Then s.Close()
		End Try
	End Sub
	''' <summary>
	''' Convenience overload that serializes with no context object.
	''' </summary>
	Public Shared Sub BinarySerialize(ByVal FileName As String, ByVal o As Object)
		SHA.BinarySerialize(FileName, o, Nothing)
	End Sub

	''' <summary>
	''' Counterpart of BinarySerialize. Pass the same kind of ContextObject that the types in the
	''' graph expect to find in their deserialization context.
	''' </summary>
	Public Shared Function BinaryDeserialize(ByVal FileName As String, ByVal ContextObject As Object) As Object
		Dim s As FileStream = Nothing
		Try
			s = New FileStream(FileName, FileMode.Open)
			Dim f As New BinaryFormatter(Nothing, New StreamingContext(StreamingContextStates.File, ContextObject))
			Return f.Deserialize(s)
		Catch ex As Exception
			Throw ex
		Finally
			If s IsNot Nothing Then s.Close()
		End Try
	End Function

	Public Shared Function BinaryDeserialize(ByVal FileName As String) As Object
		Return BinaryDeserialize(FileName, Nothing)
	End Function

	'''<summary>Serialize a series of members in the serializationinfo</summary>
	'''<param name="ClassObj">Class object to serialize. MUST NOT BE VALUE TYPE.</param>
	'''<param name="info">Serialization data container</param>
	'''<param name="MembersToSerialize">Memberso to serialize</param>
	Public Shared Sub SerializeMembers(ByVal ClassObj As Object, ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext, _
	  ByVal ParamArray MembersToSerialize() As String)
		Dim SerializedValue As Object
		Dim Members() As MemberInfo, MemberName As String
		For Each MemberName In MembersToSerialize
			' Each name is looked up among the instance members, public or not, of the runtime
			' type, and the first match decides whether it is read as a field or as a property. A
			' name that is neither, such as a method, ends in the property branch and fails there
			' because GetProperty finds nothing.
			Members = ClassObj.GetType.GetMember(MemberName, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
			If Members.Length > 0 Then
				If Members(0).MemberType = MemberTypes.Field Then
					Dim FieldInfo As FieldInfo = ClassObj.GetType.GetField(MemberName, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
					If Not FieldInfo Is Nothing Then
						SerializedValue = FieldInfo.GetValue(ClassObj)
						' The value is stored under the bare member name. DeserializeMembers must
						' therefore be given the same names, and other values added to the same
						' SerializationInfo must not reuse them.
						info.AddValue(MemberName, SerializedValue)
					Else
						Throw New SerializationException("Il campo '" & MemberName & "' della classe '" & ClassObj.GetType.Name & "' non esiste! Impossibile serializzarlo.")
					End If
				Else
					Dim PropertyInfo As PropertyInfo = ClassObj.GetType.GetProperty(MemberName, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
					If Not PropertyInfo Is Nothing Then
						Try
							' Property getters run here, so any exception a getter throws surfaces
							' as a SerializationException naming the property.
							SerializedValue = PropertyInfo.GetValue(ClassObj, Nothing)
							info.AddValue(MemberName, SerializedValue)
						Catch ex As Exception
							Throw New SerializationException("Errore interrogazioe proprietà '" & MemberName & "' della classe '" & ClassObj.GetType.Name & "'. Impossibile serializzarla.")
						End Try
					Else
						Throw New SerializationException("La proprietà '" & MemberName & "' della classe '" & ClassObj.GetType.Name & "' non esiste! Impossibile serializzarla.")
					End If
				End If
			Else
				Throw New SerializationException("Il membro specificato '" & MemberName & "' della classe '" & ClassObj.GetType.Name & "' non esiste! Impossibile serializzarlo.")
			End If
		Next MemberName
	End Sub
	''' <summary>
	''' Mirror of SerializeMembers: each stored value is read back with the declared field or
	''' property type and written into ClassObj through reflection. ClassObj must already exist, and
	''' every name must be present in info.
	''' </summary>
	Public Shared Sub DeserializeMembers(ByVal ClassObj As Object, ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext, _
	  ByVal ParamArray MembersToDeserialize() As String)
		Dim Members() As MemberInfo, MemberName As String
		For Each MemberName In MembersToDeserialize
			Members = ClassObj.GetType.GetMember(MemberName, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
			If Members.Length > 0 Then
				If Members(0).MemberType = MemberTypes.Field Then
					Dim FieldInfo As FieldInfo = ClassObj.GetType.GetField(MemberName, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
					If Not FieldInfo Is Nothing Then
						FieldInfo.SetValue(ClassObj, info.GetValue(MemberName, FieldInfo.FieldType))
					Else
						Throw New SerializationException("Il campo '" & MemberName & "' della classe '" & ClassObj.GetType.Name & "' non esiste! Impossibile deserializzarlo.")
					End If
				Else
					Dim PropertyInfo As PropertyInfo = ClassObj.GetType.GetProperty(MemberName, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
					If Not PropertyInfo Is Nothing Then
						Try
							' Setters run in the order the names were passed, so a setter that
							' depends on another member needs that member listed earlier.
							PropertyInfo.SetValue(ClassObj, info.GetValue(MemberName, PropertyInfo.PropertyType), Nothing)
						Catch ex As Exception
							Throw New SerializationException("Errore impostazione della proprietà '" & MemberName & "' della classe '" & ClassObj.GetType.Name & "'. Impossibile deserializzarla.", ex)
						End Try
					Else
						Throw New SerializationException("La proprietà '" & MemberName & "' della classe '" & ClassObj.GetType.Name & "' non esiste! Impossibile deserializzarla.")
					End If
				End If
			Else
				Throw New SerializationException("Il membro specificato '" & MemberName & "' della classe '" & ClassObj.GetType.Name & "' non esiste! Impossibile deserializzarlo.")
			End If
		Next MemberName
	End Sub

	''' <summary>
	''' Stores the list as Name.Count plus one entry per element named Name(0), Name(1) and so on;
	''' Name "Rows" with two items gives "Rows.Count"=2, "Rows(0)" and "Rows(1)". Nothing elements
	''' are written as the string "NULL", which the reader maps back to Nothing, so an element that
	''' really is the string "NULL" also comes back as Nothing.
	''' </summary>
	Public Shared Sub SerializeList(ByVal List As IList, ByVal Name As String, ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
		Dim n As Integer
		Dim al As New ArrayList(List)
		info.AddValue(Name & ".Count", al.Count)
		For n = 0 To al.Count - 1
			If al(n) Is Nothing Then
				info.AddValue(Name & "(" & n & ")", "NULL")
			Else
				info.AddValue(Name & "(" & n & ")", al(n))
			End If
		Next n
	End Sub
	''' <summary>
	''' Rebuilds a list written by SerializeList under the same Name. Elements come back as Object
	''' in their stored order, and the result is always a new ArrayList, whatever list type was
	''' serialized.
	''' </summary>
	Public Shared Function DeserializeList(ByVal Name As String, ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext) As IList
		Dim n As Integer
		Dim al As New ArrayList
		Dim item As Object
		For n = 0 To info.GetInt32(Name & ".Count") - 1
			item = info.GetValue(Name & "(" & n & ")", GetType(Object))
			' The type-name test plus the late-bound equality picks out the "NULL" marker; every
			' other value, including other strings, is added as read.
			If item.GetType.Name = "String" AndAlso item = "NULL" Then
				al.Add(Nothing)
			Else
				al.Add(item)
			End If
		Next n
		Return al
	End Function

	''' <summary>
	''' Same layout as SerializeList, but the count key is Name.Length. Array is only read here,
	''' although it is passed ByRef.
	''' </summary>
	Public Shared Sub SerializeStaticArray(ByRef Array As Array, ByVal Name As String, ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
		Dim n As Integer
		info.AddValue(Name & ".Length", Array.Length)
		For n = 0 To Array.Length - 1
			If Array(n) Is Nothing Then
				info.AddValue(Name & "(" & n & ")", "NULL")
			Else
				info.AddValue(Name & "(" & n & ")", Array(n))
			End If
		Next n
	End Sub
	''' <summary>
	''' Fills an array the caller has already allocated, writing each stored element at its index,
	''' so the array needs at least the stored Length. Slots past that length keep their current
	''' values.
	''' </summary>
	Public Shared Sub DeserializeStaticArray(ByRef Array As Array, ByVal Name As String, ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
		Dim n As Integer
		Dim item As Object
		For n = 0 To info.GetInt32(Name & ".Length") - 1
			item = info.GetValue(Name & "(" & n & ")", GetType(Object))
			If item.GetType.Name = "String" AndAlso item = "NULL" Then
				Array(n) = Nothing
			Else
				Array(n) = item
			End If
		Next n
	End Sub

	''' <summary>
	''' Walks every entry and compares names exactly, so a deserializer can check for an optional
	''' value before calling GetValue, which throws when the name is absent. The cost grows linearly
	''' with the number of entries.
	''' </summary>
	Public Shared Function SerializationInfoPresent(ByVal Name As String, ByVal info As Runtime.Serialization.SerializationInfo) As Boolean
		Dim i As Runtime.Serialization.SerializationInfoEnumerator = info.GetEnumerator
		Do While i.MoveNext
			If i.Name = Name Then Return True
		Loop
		Return False
	End Function

	''' <summary>
	''' Counts non-overlapping occurrences, because each search restarts just past the previous
	''' match. StartPos begins at minus the length so that the first search starts at index 0.
	''' Example: "aaaa" with "aa" finds positions 0 and 2 and returns 2, not 3.
	''' </summary>
	Public Shared Function SubStringCount(ByVal MainString As String, ByVal SubString As String) As Integer
		Dim StartPos As Integer = -SubString.Length
		Dim N As Integer = 0
		Do
			StartPos = MainString.IndexOf(SubString, StartPos + SubString.Length)
			If StartPos > -1 Then
				N += 1
			Else
				Exit Do
			End If
		Loop
		Return N
	End Function
	''' <summary>
	''' Runs the same scan but stops at the first match that starts after ToPos, so a match
	''' beginning exactly at ToPos still counts. Matches come in order, so no later one could
	''' qualify.
	''' </summary>
	Public Shared Function SubStringCount(ByVal MainString As String, ByVal SubString As String, ByVal ToPos As Integer) As Integer
		Dim StartPos As Integer = -SubString.Length
		Dim N As Integer = 0
		Do
			StartPos = MainString.IndexOf(SubString, StartPos + SubString.Length)
			If StartPos > -1 AndAlso StartPos <= ToPos Then
				N += 1
			Else
				Exit Do
			End If
		Loop
		Return N
	End Function

	'''<summary>Get string text of exception stack trace (exception recursive stack).</summary>
	'''<param name="ex">Exception to convert to string</param>
	'''<param name="Level">Exception stack level</param>
	'''<returns>The exception string</returns>
	Private Shared Function ExceptionToStringRecursive(ByVal ex As Exception, Optional ByVal Level As Integer = 0) As String
		' LevelPadding indents every line by one space per nesting level, so each inner exception
		' appears shifted right under its parent.
		Dim sb As New StringBuilder, LevelPadding As String = New String(" "c, Level)
		' The header is written even when ex is Nothing, so ExceptionToString(Nothing) yields only
		' "[NULL]".
		sb.AppendLine(LevelPadding & "[" & If(ex IsNot Nothing, ex.GetType.FullName, "NULL") & "]")
		If ex IsNot Nothing Then
			' A non-Nothing string from PWCallBack.Instance replaces the type-specific detail
			' block. The stack trace, the inner exceptions and the reflected command text are
			' still appended after it.
			Dim CBString As String = PWCallBack.Instance.CallExceptionToString(ex, Level)

			If CBString IsNot Nothing Then
				'L'utente personalizza ExceptionToString
				sb.AppendLine(CBString)

			Else
				'Nessuna personalizzazione: formattazione standard
				If ex.GetType Is GetType(SqlClient.SqlException) Then
					'SqlException
					Dim ExSql As SqlClient.SqlException = CType(ex, SqlClient.SqlException)
					' Continuation lines of a multi-line message get the padding plus 11 spaces,
					' the width of "Message:   ", so they line up under the first line of text.
					' Each entry of Errors then follows in its own numbered block.
					sb.Append(String.Format("{0}Message:   {2}{1}{0}Source:    {3}{1}{0}State:     {4}{1}{0}Procedure: {5}{1}", LevelPadding, vbCrLf, ExSql.Message.Replace(vbCrLf, vbCrLf & LevelPadding & "           "), ExSql.Source, ExSql.State, ExSql.Procedure))
					For n As Integer = 0 To ExSql.Errors.Count - 1
						sb.Append(String.Format("{2}   --- ERROR {0} ---{1}", n + 1, vbCrLf, LevelPadding))
						sb.Append(String.Format("{2}   Server:     {0}{1}", ExSql.Errors(n).Server, vbCrLf, LevelPadding))
						' Here the indent is 15 spaces, matching the wider "   Message:    " label
						' used inside each error block.
						sb.Append(String.Format("{2}   Message:    {0}{1}", ExSql.Errors(n).Message.Replace(vbCrLf, vbCrLf & LevelPadding & "               "), vbCrLf, LevelPadding))
						sb.Append(String.Format("{2}   Number:     {0}{1}", ExSql.Errors(n).Number, vbCrLf, LevelPadding))
						sb.Append(String.Format("{2}   Class:      {0}{1}", ExSql.Errors(n).Class, vbCrLf, LevelPadding))
						sb.Append(String.Format("{2}   LineNumber: {0}{1}", ExSql.Errors(n).LineNumber, vbCrLf, LevelPadding))
						sb.Append(String.Format("{2}   Source:     {0}{1}", ExSql.Errors(n).Source, vbCrLf, LevelPadding))
						sb.Append(String.Format("{2}   Procedure:  {0}{1}", ExSql.Errors(n).Procedure, vbCrLf, LevelPadding))
						sb.Append(String.Format("{2}   State:      {0}{1}", ExSql.Errors(n).State, vbCrLf, LevelPadding))
					Next n

				ElseIf ex.GetType Is GetType(DBConcurrencyException) Then
					'DBConcurrencyException
					Dim ExDBCC As DBConcurrencyException = CType(ex, DBConcurrencyException)
					sb.Append(String.Format("{0}Message:   {2}{1}", LevelPadding, vbCrLf, ExDBCC.Message.Replace(vbCrLf, vbCrLf & LevelPadding & "           ")))
					sb.Append(String.Format("{0}Source:    {2}{1}", LevelPadding, vbCrLf, ExDBCC.Source))
					sb.Append(String.Format("{0}ROWCOUNT:  {2}{1}", LevelPadding, vbCrLf, ExDBCC.RowCount))
					' The conflicting row is dumped through DataRowToString, which prints only
					' "<deleted row>" when that row is in Deleted state.
					sb.Append(String.Format("{0}ROW:       {2}{1}", LevelPadding, vbCrLf, DataRowToString(ExDBCC.Row)))

				Else
					'Standard
					sb.Append(String.Format("{0}Message:   {2}{1}", LevelPadding, vbCrLf, ex.Message.Replace(vbCrLf, vbCrLf & LevelPadding & "           ")))
					sb.Append(String.Format("{0}Source:    {2}{1}", LevelPadding, vbCrLf, ex.Source))
				End If

				' TargetSite and HelpLink can be Nothing, so both fall back to the text NULL
				' instead of an empty field.
				sb.Append(String.Format("{0}TargetSite:{2}{1}", LevelPadding, vbCrLf, If(ex.TargetSite IsNot Nothing, ex.TargetSite.Name, "NULL")))
				sb.Append(String.Format("{0}HelpLink:  {2}{1}", LevelPadding, vbCrLf, If(ex.HelpLink IsNot Nothing, ex.HelpLink, "NULL")))

				' Each Data entry is printed as key = value, with Nothing values shown as NULL.
				If ex.Data IsNot Nothing AndAlso ex.Data.Count > 0 Then
					sb.AppendLine(LevelPadding & "--- DATA ---")
					Dim k As Object
					For Each k In ex.Data.Keys
						sb.AppendLine(String.Format("{2}{0} = {1}", _
										   k, If(ex.Data(k), "NULL"), LevelPadding))
					Next k
				End If
			End If

			' Stack trace lines are re-indented the same way as messages, so nested traces stay
			' aligned with their exception.
			If ex.StackTrace IsNot Nothing Then
				sb.AppendLine(LevelPadding & "--- STACKTRACE ---")
				sb.AppendLine(LevelPadding & ex.StackTrace.Replace(vbCrLf, vbCrLf & LevelPadding))
			End If
			' This is an exact type test. An AggregateException has all its InnerExceptions
			' printed one level deeper, each numbered as "(i / count)". Any other exception,
			' including a subclass of AggregateException, follows only its single InnerException.
			If ex.GetType Is GetType(AggregateException) Then
				Dim AggrEx As AggregateException = CType(ex, AggregateException)
				Dim i As Integer = 0
				For Each InnerEx As Exception In AggrEx.InnerExceptions
					sb.AppendLine(LevelPadding & String.Format("--- INNER EXCEPTION ({0} / {1}) ---", i + 1, AggrEx.InnerExceptions.Count))
					sb.AppendLine(ExceptionToStringRecursive(InnerEx, Level + 1)) ' Recursion Yeah!
					i += 1
				Next
			Else
				If ex.InnerException IsNot Nothing Then
					sb.AppendLine(LevelPadding & "--- INNER EXCEPTION ---")
					sb.AppendLine(ExceptionToStringRecursive(ex.InnerException, Level + 1)) ' Recursion Yeah!
				End If
			End If

			'MANAGE EX TYPES
			If ex.GetType.Name = "DatamasterExecException" Then
				' The type is recognised only by its simple name, and its public instance field
				' CommandDetailed is read through reflection. The text is appended without level
				' padding.
				Dim ff As FieldInfo = ex.GetType.GetField("CommandDetailed", BindingFlags.Public Or BindingFlags.Instance)
				If ff IsNot Nothing Then
					sb.AppendLine("--- DB COMMAND ---")
					sb.Append(ff.GetValue(ex))
				End If
			End If
		End If
		Return sb.ToString
	End Function

	''' <summary>
	''' Entry point for the recursive formatter, starting at indent level 0. ex is ByRef but never
	''' reassigned.
	''' </summary>
	Public Shared Function ExceptionToString(ByRef ex As Exception) As String
		Return ExceptionToStringRecursive(ex, 0)
	End Function
	''' <summary>
	''' Lists every column as "Name: value" through GetFormattedObject, so strings appear quoted and
	''' DBNull shows as DBNULL. The separator is written with AppendLine, which puts each field
	''' after the first on a new line: a row with Id 1 and Name Pen gives "Id: 1, " and then a line
	''' "Name: "Pen"".
	''' </summary>
	Public Shared Function DataRowToString(ByVal DR As DataRow, Optional ByVal FieldsSeparator As String = ", ") As String
		Dim st As New System.Text.StringBuilder

		If DR.RowState <> DataRowState.Deleted Then
			For Each col As DataColumn In DR.Table.Columns
				If st.Length > 0 Then st.AppendLine(FieldsSeparator)
				st.Append(String.Format("{0}: {1}", col.ColumnName, SHA.GetFormattedObject(DR(col.ColumnName))))
			Next
		Else
			'I valori di una riga cancellata non sono disponibili
			st.Append("<deleted row>")
		End If

		Return st.ToString

	End Function

	''' <summary>
	''' Builds a fixed-width text grid. The matrix a has one column per DataColumn and one row each
	''' for the column name, for "(" plus the type name, and for every data row. Each column is
	''' padded to its widest cell.
	''' </summary>
	Public Shared Function DataTableToString(ByVal DT As DataTable) As String
		Dim st As New System.Text.StringBuilder

		Dim a(,) As String
		' An upper bound of Rows.Count + 1 gives exactly Rows.Count + 2 rows, for the two header
		' rows plus the data.
		ReDim a(DT.Columns.Count - 1, DT.Rows.Count + 1)
		Dim maxlen As Integer
		Dim ColTypeName As String
		For n As Integer = 0 To DT.Columns.Count - 1
			a(n, 0) = DT.Columns(n).ColumnName
			a(n, 1) = "(" & DT.Columns(n).DataType.Name
			For i As Integer = 0 To DT.Rows.Count - 1
				a(n, i + 2) = SHA.GetFormattedObject(DT.Rows(i)(n))
			Next i
			maxlen = 0
			For i As Integer = 0 To a.GetLength(1) - 1
				If a(n, i).Length > maxlen Then maxlen = a(n, i).Length
			Next i
			For i As Integer = 0 To a.GetLength(1) - 1
				If a(n, i).Length < maxlen Then
					ColTypeName = DT.Columns(n).DataType.Name.ToLower
					' Type names containing int, decimal, single, double or byte are
					' right-aligned, and everything else is left-aligned. Example: an Int32 column
					' "Qty" holding 5 and 120 has "(Int32" (6 chars) as its widest cell, so the
					' cells become "   Qty", "(Int32", "     5" and "   120".
					If ColTypeName.Contains("int") OrElse ColTypeName.Contains("decimal") OrElse ColTypeName.Contains("single") OrElse ColTypeName.Contains("double") OrElse ColTypeName.Contains("byte") Then
						a(n, i) = New String(" "c, maxlen - a(n, i).Length) & a(n, i)
					ElseIf ColTypeName = "string" Then
						a(n, i) = a(n, i) & New String(" "c, maxlen - a(n, i).Length)
					Else
						a(n, i) = a(n, i) & New String(" "c, maxlen - a(n, i).Length)
					End If
				End If
			Next i
		Next n

		For i As Integer = 0 To a.GetLength(1) - 1
			For n As Integer = 0 To a.GetLength(0) - 1
				If n > 0 Then st.Append(" ")
				st.Append(a(n, i))
			Next n
			' After the type row (i = 1) a line of dashes as wide as each padded cell is added, so
			' the underline matches the column widths.
			If i = 1 Then
				For n As Integer = 0 To a.GetLength(0) - 1
					If n > 0 Then st.Append(" ")
					st.Append(New String("-"c, a(n, i).Length))
				Next n
			End If
			st.AppendLine()
		Next i

		Return st.ToString
	End Function

	''' <summary>
	''' Turns a value into diagnostic text. Nothing gives NULL and DBNull gives DBNULL. Strings are
	''' wrapped in double quotes, Booleans give True or False, DataRow and DataTable use the dumps
	''' above, and anything else uses ToString. Type checks are exact, so a subclass of DataTable
	''' falls through to ToString.
	''' </summary>
	Public Shared Function GetFormattedObject(ByVal Obj As Object) As String
		Dim ObjType As Type = If(Obj IsNot Nothing, Obj.GetType, Nothing)
		If Obj Is Nothing Then
			Return "NULL"

		ElseIf Obj Is DBNull.Value Then
			Return "DBNULL"

		ElseIf ObjType Is GetType(String) Then
			Return """" & CStr(Obj) & """"

		ElseIf ObjType Is GetType(Boolean) Then
			Return If(CBool(Obj), "True", "False")

		ElseIf ObjType Is GetType(Boolean?) Then
			Dim b As Boolean? = CType(Obj, Boolean?)
			If b.HasValue Then
				Return SHA.GetFormattedObject(b.Value)
			Else
				Return "Nothing"
			End If

		ElseIf ObjType Is GetType(DataRow) Then
			Return DataRowToString(Obj)

		ElseIf ObjType Is GetType(DataTable) Then
			Return DataTableToString(Obj)

		Else
			Return Obj.ToString
		End If
	End Function

	''' <summary>
	''' Produces the command text, the timeout in seconds and the command type, then one line per
	''' parameter with name=value, direction, DbType and source column. Null and DBNull values both
	''' print as &lt;NULL&gt;, and a Nothing command gives the text "Nothing".
	''' </summary>
	Public Shared Function CommandToString(ByVal Cmd As IDbCommand) As String
		Dim pr As IDataParameter, pn As String, sb As New Text.StringBuilder(1000)

		If Cmd IsNot Nothing Then
			For Each pr In Cmd.Parameters
				pn = CStr(IsNull(pr.Value, "<NULL>"))
				sb.Append(pr.ParameterName & "=" & pn)
				sb.Append(" (direction: " & pr.Direction.ToString & ", type: " & pr.DbType.ToString & ", sourcecolumn: " & pr.SourceColumn & ")")
				sb.Append(vbCrLf)
			Next

			Return String.Format("CommandText: {1}{0}CommandTimeout: {2} sec.{0}CommandType: {3}{0}Seguono parametri:{0}{4}", _
			  vbCrLf, Cmd.CommandText, Cmd.CommandTimeout, Cmd.CommandType.ToString, sb.ToString)
		Else
			Return "Nothing"
		End If
	End Function

	Public Shared Sub ConvertCommand(ByVal Cmd As IDbCommand)
		Dim par As IDbDataParameter, ParIndex As Integer
		For Each par In Cmd.Parameters
			'Sostituisco il primo "?" rimasto con il nome del parametro
			ParIndex = Cmd.CommandText.IndexOf("?")
			If ParIndex >= 0 Then
				Cmd.CommandText = Cmd.CommandText.Substring(0, ParIndex) & _
				  par.ParameterName & Cmd.CommandText.Substring(ParIndex + 1)
			End If
		Next
	End Sub
	''' <summary>
	''' Sets each parameter's Value to Nothing, not DBNull. The command keeps its parameter list;
	''' only the values are cleared.
	''' </summary>
	Public Shared Sub ResetCommandParameters(ByVal Cmd As IDbCommand)
		For Each par As IDataParameter In Cmd.Parameters
			par.Value = Nothing
		Next par
	End Sub

	''' <summary>
	''' Looks for a direct child named ControlName followed by Index, so ("txtRow", 3) looks for
	''' "txtRow3". Nested controls are not searched, and Nothing means no name matched.
	''' </summary>
	Public Shared Function GetControl(ByRef Container As Control, ByVal ControlName As String, ByVal Index As Integer) As Control
		Dim FindCtlName As String = ControlName & CStr(Index)
		For Each c As Control In Container.Controls
			If c.Name = FindCtlName Then Return c
		Next
		Return Nothing
	End Function

	''' <summary>
	''' GetCallingAssembly here is the assembly that called this method, so the version reported
	''' comes from the caller's file, read through its Location.
	''' </summary>
	Public Shared Function GetAssemblyVersion() As FileVersionInfo
		Return GetAssemblyVersion(Reflection.Assembly.GetCallingAssembly)
	End Function

	'''<summary>Get the Assembly version of the passed assembly file</summary>
	'''<param name="AssemblyFilename">Assembly file name to get Version</param>
	'''<returns>The Assembly version if assembly file exists.</returns>
	'''<exception cref="System.IO.FileNotFoundException">Thrown if file does not exists.</exception>
	Public Shared Function GetAssemblyVersion(ByVal AssemblyFilename As String) As FileVersionInfo
		' Relative names are resolved against AppPath first. GetAbsolutePath throws for any name
		' containing "..", before the existence check is reached.
		AssemblyFilename = GetAbsolutePath(AssemblyFilename, SHA.AppPath)
		If Not System.IO.File.Exists(AssemblyFilename) Then Throw New System.IO.FileNotFoundException("Il file " & AssemblyFilename & " non è stato trovato")
		Return FileVersionInfo.GetVersionInfo(AssemblyFilename)
	End Function

	'''<summary>Get assembly version of passed assembly</summary>
	'''<param name="Assembly">Assembly to get version</param>
	'''<returns>The version of passed assembly</returns>
	Public Shared Function GetAssemblyVersion(ByVal Assembly As Assembly) As FileVersionInfo
		' Reads the file version resource of the file on disk that the assembly was loaded from.
		Return FileVersionInfo.GetVersionInfo(Assembly.Location)
	End Function

	'''<summary>It returns a string representing passed TimeSpan.</summary>
	'''<param name="TS">TimeSpan to print in string format.</param>
	'''<param name="Symbols">Added symbols in the string. With Symbolic the TimeSpan is formatted with symbols like the following format: dd.hh:mm:ss.lll. With ShortITA or ShortENG, short unit names are put between the parts, with WordITA and WordENG the units are written as whole words (days, hours, minutes, etc..)</param>
	'''<param name="SmallerUnit">Smaller TimeSpan unit (see TimeSpanPart enum).</param>
	'''<param name="LargerUnit">Larger TimeSpan unit. If TimeSpanPart.Auto it will chosen automatically depending on total TimeSpan (ex. if lower than 24 hours, it starts with Hours).</param>
	'''<returns>The formatted TimeSpan in string format.</returns>
	'''<remarks>TimeSpan length is not limited to 24 hours!</remarks>
	Public Shared Function TimeSpanFormat(ByVal TS As TimeSpan, Optional ByVal Symbols As TimeSpanSymbols = TimeSpanSymbols.Symbolic, Optional ByVal SmallerUnit As TimeSpanPart = TimeSpanPart.Auto, Optional ByVal LargerUnit As TimeSpanPart = TimeSpanPart.Auto) As String
		Dim sb As New System.Text.StringBuilder
		Dim TSDays As Integer, TSHours As Integer, TSMinutes As Integer, TSSeconds As Integer, TSMilliseconds As Integer

		' Symbolic output always shows at least hours and minutes. With Auto, the first unit is
		' Days when the span reaches a day and Hours otherwise. An explicit first unit below hours
		' is widened to Hours.
		If Symbols = TimeSpanSymbols.Symbolic Then
			If LargerUnit = TimeSpanPart.Auto Then
				If TS.TotalDays >= 1 Then
					LargerUnit = TimeSpanPart.Days
				Else
					LargerUnit = TimeSpanPart.Hours
				End If
			ElseIf LargerUnit > TimeSpanPart.Hours Then
				LargerUnit = TimeSpanPart.Hours
			End If
			' The last unit is milliseconds when the span has a millisecond part, seconds when it
			' has seconds, and minutes otherwise. An explicit Days or Hours as last unit is
			' lowered to Minutes.
			If SmallerUnit = TimeSpanPart.Auto Then
				If TS.Milliseconds <> 0 Then
					SmallerUnit = TimeSpanPart.Milliseconds
				ElseIf TS.Seconds <> 0 Then
					SmallerUnit = TimeSpanPart.Seconds
				Else
					SmallerUnit = TimeSpanPart.Minutes
				End If
			ElseIf SmallerUnit < TimeSpanPart.Minutes Then
				SmallerUnit = TimeSpanPart.Minutes
			End If
		Else
			' Word and short styles start at the largest unit with a non-zero total, so 90 seconds
			' starts at Minutes. They end at the smallest non-zero component.
			If LargerUnit = TimeSpanPart.Auto Then
				If TS.TotalDays >= 1 Then
					LargerUnit = TimeSpanPart.Days
				ElseIf TS.TotalHours >= 1 Then
					LargerUnit = TimeSpanPart.Hours
				ElseIf TS.TotalMinutes >= 1 Then
					LargerUnit = TimeSpanPart.Minutes
				ElseIf TS.TotalSeconds >= 1 Then
					LargerUnit = TimeSpanPart.Seconds
				Else
					LargerUnit = TimeSpanPart.Milliseconds
					If TS.TotalMilliseconds = 0 Then LargerUnit = TimeSpanPart.Hours
				End If
			End If
			If SmallerUnit = TimeSpanPart.Auto Then
				If TS.Milliseconds <> 0 Then
					SmallerUnit = TimeSpanPart.Milliseconds
				ElseIf TS.Seconds <> 0 Then
					SmallerUnit = TimeSpanPart.Seconds
				ElseIf TS.Minutes <> 0 Then
					SmallerUnit = TimeSpanPart.Minutes
				ElseIf TS.Hours <> 0 Then
					SmallerUnit = TimeSpanPart.Hours
				Else
					SmallerUnit = TimeSpanPart.Days
				End If
			End If
		End If

		' TimeSpanPart values grow as units shrink, so this loop runs from the larger unit to the
		' smaller one. The first unit takes the whole truncated total, so 26 hours starting at
		' Hours shows 26. Later units take only their own component.
		For n As TimeSpanPart = LargerUnit To SmallerUnit
			Select Case n
				Case TimeSpanPart.Days
					TSDays = CInt(IIf(n = LargerUnit, Int(TS.TotalDays), TS.Days))
					' The first index picks the plural form for 0 and for values above 1, and the
					' singular for exactly 1. Example, Symbolic with 1 day 2 h 3 min: Days gives
					' "1" and ".", then "02:" and "03:", making "1.02:03:", whose last colon is
					' removed below.
					sb.Append(TSDays & TimeSpanFormatSymbols(IIf(TSDays > 1 Or TSDays = 0, 1, 0), Symbols, n))
				Case TimeSpanPart.Hours
					TSHours = CInt(IIf(n = LargerUnit, Int(TS.TotalHours), TS.Hours))
					sb.Append(TSHours.ToString("00") & TimeSpanFormatSymbols(IIf(TSHours > 1 Or TSHours = 0, 1, 0), Symbols, n))
				Case TimeSpanPart.Minutes
					TSMinutes = CInt(IIf(n = LargerUnit, Int(TS.TotalMinutes), TS.Minutes))
					' Example with ShortENG and 90 seconds: Minutes gives "01" plus the singular "
					' min ", and Seconds gives "30" plus the plural " sec ". The final TrimEnd
					' turns this into "01 min 30 sec".
					sb.Append(TSMinutes.ToString("00") & TimeSpanFormatSymbols(IIf(TSMinutes > 1 Or TSMinutes = 0, 1, 0), Symbols, n))
				Case TimeSpanPart.Seconds
					TSSeconds = CInt(IIf(n = LargerUnit, Int(TS.TotalSeconds), TS.Seconds))
					sb.Append(TSSeconds.ToString("00") & TimeSpanFormatSymbols(IIf(TSSeconds > 1 Or TSSeconds = 0, 1, 0), Symbols, n))
				Case TimeSpanPart.Milliseconds
					TSMilliseconds = CInt(IIf(n = LargerUnit, Int(TS.TotalMilliseconds), TS.Milliseconds))
					sb.Append(TSMilliseconds.ToString("000") & TimeSpanFormatSymbols(IIf(TSMilliseconds > 1 Or TSMilliseconds = 0, 1, 0), Symbols, n))
			End Select
		Next n

		'Se Symbolic, aggiusto alcuni dettagli visivi (rimozione ultimo carattere)
		If Symbols = TimeSpanSymbols.Symbolic AndAlso sb.Length > 0 AndAlso SmallerUnit <> TimeSpanPart.Milliseconds Then
			' Each Symbolic symbol is a separator placed after its number, so the last one is
			' dropped. The milliseconds symbol is empty, which is why that case is excluded:
			' "00:00:05.250" keeps its final digit.
			sb.Remove(sb.Length - 1, 1)
		End If

		Return sb.ToString.TrimEnd 'Rimuovo eventuali spazi alla fine
	End Function

	''' <summary>
	''' Manifest names are the namespace and the file name joined by a dot, so "MyApp.Resources" and
	''' "logo.ico" give "MyApp.Resources.logo.ico". GetCallingAssembly makes this search the
	''' caller's assembly, and a missing resource gives Nothing.
	''' </summary>
	Public Shared Function GetResource(ByVal ResourceName As String, ByVal BaseNameSpace As String) As IO.Stream
		Return Reflection.Assembly.GetCallingAssembly.GetManifestResourceStream(BaseNameSpace & "." & ResourceName)
	End Function
	'''<summary>Retrieve the requested resource from the provided assembly.</summary>
	'''<param name="ResourceName">Resource name with file extension (es: 'mycolors.brd').</param>
	'''<param name="BaseNameSpace">Assembly default namespace (es: MainFormNamespace.Resources).</param>
	'''<returns>The resource stream object.</returns>
	Public Shared Function GetResource(ByVal Assembly As Reflection.Assembly, ByVal ResourceName As String, ByVal BaseNameSpace As String) As IO.Stream
		Return Assembly.GetManifestResourceStream(BaseNameSpace & "." & ResourceName)
	End Function

	''' <summary>
	''' Loads an icon from the caller's embedded resources, using the same name rule as GetResource.
	''' </summary>
	Public Shared Function GetResourceIcon(ByVal ResourceName As String, ByVal BaseNameSpace As String) As Drawing.Icon
		Return New Drawing.Icon(Reflection.Assembly.GetCallingAssembly.GetManifestResourceStream(BaseNameSpace & "." & ResourceName))
	End Function

	''' <summary>
	''' Reads a whole embedded text resource of the calling assembly. Nothing comes back both when
	''' the resource is missing and when reading fails, and the reader and the stream are disposed
	''' on every path.
	''' </summary>
	Public Shared Function GetResourceString(ByVal ResourceName As String, ByVal BaseNameSpace As String) As String
		Dim str As IO.Stream = GetResource(Reflection.Assembly.GetCallingAssembly, ResourceName, BaseNameSpace)
		If str Is Nothing Then
			Return Nothing
		Else
			Dim sr As IO.StreamReader = Nothing
			Try
				sr = New IO.StreamReader(str)
				Return sr.ReadToEnd
			Catch ex As Exception
				Return Nothing
			Finally
				If sr IsNot Nothing Then sr.Dispose()
				str.Dispose()
			End Try
		End If
	End Function

	'''<summary>Get the application executable file path (but not filename)</summary>
	'''<returns>The executing assembly path (ex. 'C:\Program Files\Myapp\')</returns>
	'''<remarks>It return the assembly path (executable file name excluded).
	'''So, if called from a form or module in a dll, the dll path will be returned.</remarks>
	Public Shared ReadOnly Property AppPath() As String
		Get
			' GetDirectoryName returns the folder without a trailing separator. GetAbsolutePath
			' accepts a base path with or without one.
			Return IO.Path.GetDirectoryName(Reflection.Assembly.GetCallingAssembly.Location)
		End Get
	End Property

	'''<summary>Calculate the absolute path by concatenating the passed base path
	'''with the passed relative path string. Obviously, you cannot use
	'''startup '../' relative path strings.</summary>
	'''<param name="RelativePath">Relative path/file name to concatenate.</param>
	'''<param name="BasePath">Base path to concatenate file\path string.</param>
	'''<returns>The full qualified path/file name</returns>
	'''<exception cref="System.Exception">Thrown if '..' directory up sequence is found.</exception>
	Public Shared Function GetAbsolutePath(ByVal RelativePath As String, ByVal BasePath As String) As String
		' Any ".." is refused, even inside a file name such as "a..b.txt", because only plain
		' concatenation is done.
		If RelativePath.IndexOf("..") >= 0 Then Throw New System.Exception("Directory up sequence '..' not yet supported.")

		' A trailing backslash on the base is removed so that exactly one separator joins it to
		' the relative part.
		If BasePath.EndsWith("\") Then BasePath = BasePath.Substring(0, BasePath.Length - 1)
		' Paths starting with two backslashes, and drive paths whose second character is a colon,
		' are already absolute and come back unchanged. Everything else gets a leading backslash
		' if needed and the base in front, so base "C:\App\" and "data\x.xml" give
		' "C:\App\data\x.xml".
		If Not RelativePath.StartsWith("\\") Then
			If RelativePath.Length < 2 OrElse RelativePath.Substring(1, 1) <> ":" Then
				If Not RelativePath.StartsWith("\") Then
					RelativePath = "\" & RelativePath
				End If
				RelativePath = BasePath & RelativePath
			End If
		End If
		Return RelativePath
	End Function

	'''<summary>Calculate the absolute path by concatenating the application path
	'''with the passed relative path string. Obviously, you cannot use
	'''startup '../' relative path strings.</summary>
	'''<param name="RelativePath">Relative path/file name to concatenate.</param>
	'''<returns>The full qualified path/file name</returns>
	'''<exception cref="System.Exception">Thrown if '..' directory up sequence is found.</exception>
	<System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
	Public Shared Function GetAbsolutePath(ByVal RelativePath As String) As String
		' NoInlining keeps this method as its own frame, so GetCallingAssembly still names the
		' assembly that called it and not one further up the stack.
		Return GetAbsolutePath(RelativePath, IO.Path.GetDirectoryName(Reflection.Assembly.GetCallingAssembly.Location))
	End Function

	''' <summary>
	''' Builds a fixed-width decimal. The value is written with "." as separator (en-US) and its
	''' sign dropped. The integer part is cut to its rightmost IntegerPartLen digits or left-padded,
	''' and the decimals are cut (not rounded) or right-padded with zeros. Example: -12.5 with
	''' lengths 5 and 2 and CommaChar "," gives "-0012,50"; with the default CommaChar it gives
	''' "-001250".
	''' </summary>
	Public Shared Function DecimalFormat(ByVal DecimalParam As Decimal, ByVal IntegerPartLen As Integer, ByVal DecimalPartLen As Integer, Optional ByVal CommaChar As Char = "ù"c, Optional ByVal IntegerAlignWithZero As Boolean = True) As String
		Dim DecimalStr As New Text.StringBuilder
		Dim DecimalStrEn As String, DecimalSeparator As String
		Dim SeparatorPos As Integer
		Dim IntPart As String, DecPart As String
		Dim NegativeNumber As Boolean = False
		Dim Culture As System.Globalization.CultureInfo = Globalization.CultureInfo.GetCultureInfo("en-US")

		DecimalStrEn = DecimalParam.ToString(Culture).Trim
		NegativeNumber = DecimalParam < 0
		If NegativeNumber Then
			' A negative value needs at least two integer slots, because the sign takes one of
			' them.
			If IntegerPartLen <= 1 Then Throw New ArgumentException("Decimal param is negative (" & DecimalParam & ") and integer part length is " & IntegerPartLen & ": cannot format!")
		End If

		If DecimalStrEn.StartsWith("-") Then DecimalStrEn = DecimalStrEn.Substring(1)
		DecimalSeparator = Culture.NumberFormat.NumberDecimalSeparator
		SeparatorPos = DecimalStrEn.IndexOf(DecimalSeparator)
		If SeparatorPos >= 0 Then
			IntPart = DecimalStrEn.Substring(0, SeparatorPos)
			DecPart = DecimalStrEn.Substring(SeparatorPos + DecimalSeparator.Length)
		Else
			IntPart = DecimalStrEn
			DecPart = ""
		End If

		If IntPart.Length > IntegerPartLen Then
			' Integer digits that do not fit are dropped from the left, so 123456 with length 4
			' keeps "3456".
			IntPart = IntPart.Substring(IntPart.Length - IntegerPartLen, IntegerPartLen)
		ElseIf IntPart.Length < IntegerPartLen Then
			IntPart = IntPart.PadLeft(IntegerPartLen, IIf(IntegerAlignWithZero, "0"c, " "c))
		End If
		If NegativeNumber Then
			' The sign overwrites the first padded character instead of being added, so the total
			' width stays IntegerPartLen.
			IntPart = "-" & IntPart.Substring(1)
		End If

		If DecPart.Length > DecimalPartLen Then
			DecPart = DecPart.Substring(0, DecimalPartLen)
		ElseIf DecPart.Length < DecimalPartLen Then
			DecPart = DecPart.PadRight(DecimalPartLen, "0"c)
		End If

		DecimalStr.Append(IntPart)
		' The default CommaChar ù means that no separator is written, which gives an
		' implied-decimal field.
		If CommaChar <> "ù" Then DecimalStr.Append(CommaChar)
		DecimalStr.Append(DecPart)

		Return DecimalStr.ToString
	End Function
	''' <summary>
	''' Inverse of DecimalFormat. It takes the first IntegerPartLen characters, skips one separator
	''' character when SeparatorPresent, takes DecimalPartLen more and parses the result with "." as
	''' separator. Example: "-001250" with 5 and 2 reads "-0012" and "50" and returns -12.50;
	''' "-0012,50" with SeparatorPresent gives the same.
	''' </summary>
	Public Shared Function DecimalConvert(ByVal DecimalStr As String, ByVal IntegerPartLen As Integer, ByVal DecimalPartLen As Integer, Optional ByVal SeparatorPresent As Boolean = False) As Decimal
		Dim Culture As System.Globalization.CultureInfo = Globalization.CultureInfo.GetCultureInfo("en-US")
		Dim sb As New Text.StringBuilder
		sb.Append(DecimalStr.Substring(0, IntegerPartLen))
		If DecimalPartLen > 0 Then
			sb.Append(Culture.NumberFormat.NumberDecimalSeparator)
			sb.Append(DecimalStr.Substring(IntegerPartLen + IIf(SeparatorPresent, 1, 0), DecimalPartLen))
		End If
		Return Decimal.Parse(sb.ToString, Culture)
	End Function

	''' <summary>
	''' Forces a string to FixedLen characters. Numeric fields keep the rightmost characters and are
	''' left-padded with zeros; text fields keep the leftmost and are right-padded with spaces.
	''' Nothing counts as empty. Example: "12345" at 3 gives "345" as numeric and "123" as text;
	''' "ab" at 4 gives "00ab" or "ab  ".
	''' </summary>
	Public Shared Function FixWidth(ByVal Str As String, ByVal FixedLen As Integer, Optional ByVal NumericField As Boolean = False) As String
		If Str Is Nothing Or IsDBNull(Str) Then Str = ""
		If Str.Length > FixedLen Then
			If NumericField Then
				Return Str.Substring(Str.Length - FixedLen)
			Else
				Return Str.Substring(0, FixedLen)
			End If
		ElseIf Str.Length < FixedLen Then
			If NumericField Then
				Return Str.PadLeft(FixedLen, "0"c)
			Else
				Return Str.PadRight(FixedLen)
			End If
		Else
			Return Str
		End If
	End Function

	''' <summary>
	''' Replaces unwanted characters instead of removing them, so the result has the same length as
	''' the input. It replaces control characters below code 32 when CleanNonPrintableChars is set,
	''' CR and LF when CleanCRLF is set, and any character listed in CharsToClean. Example: "a|b"
	''' with CharsToClean "|" and '#' gives "a#b".
	''' </summary>
	Public Shared Function StringClean(ByVal DirtyString As String, ByVal CleanNonPrintableChars As Boolean, ByVal CleanCRLF As Boolean, ByVal CharsToClean As String, ByVal ReplaceDirtyCharsWith As Char) As String
		Dim Chars(DirtyString.Length - 1) As Char
		Dim c As Char
		If CharsToClean Is Nothing Then CharsToClean = ""
		For n As Integer = 0 To DirtyString.Length - 1
			c = DirtyString.Chars(n)
			Chars(n) = If(CleanNonPrintableChars AndAlso Asc(c) < 32, ReplaceDirtyCharsWith, _
			  If((CleanCRLF AndAlso (c = ControlChars.Cr OrElse c = ControlChars.Lf)) OrElse CharsToClean.IndexOf(c) >= 0, _
				ReplaceDirtyCharsWith, c))
		Next
		Return New String(Chars)
	End Function
	''' <summary>
	''' Always replaces control characters, and uses '#' unless another replacement is given.
	''' </summary>
	Public Shared Function StringClean(ByVal DirtyString As String, ByVal CleanCRLF As Boolean, Optional ByVal ReplaceDirtyCharsWith As Char = "#"c) As String
		Return StringClean(DirtyString, True, CleanCRLF, "", ReplaceDirtyCharsWith)
	End Function
	''' <summary>
	''' Simplest form: control characters become '#'.
	''' </summary>
	Public Shared Function StringClean(ByVal DirtyString As String) As String
		Return StringClean(DirtyString, False, "#"c)
	End Function

	''' <summary>
	''' Dispatches on the upper-cased Type.Name and uses the VB conversion functions, which also
	''' convert from strings and throw on invalid input. For Byte[], a String becomes bytes through
	''' Encoding.Default and any other value gives Nothing. A type name not listed, such as a
	''' Nullable, throws.
	''' </summary>
	Public Shared Function ConvertType(ByVal Value As Object, ByVal Type As System.Type) As Object
		Select Case Type.Name.ToUpper
			Case "BYTE[]"
				If Value.GetType Is GetType(String) Then
					Return Encoding.Default.GetBytes(CStr(Value))
				Else
					Return Nothing
				End If
			Case "BOOLEAN"
				Return CBool(Value)
			Case "INTEGER", "INT32"
				Return CInt(Value)
			Case "STRING"
				Return CStr(Value)
			Case "SHORT", "INT16"
				Return CShort(Value)
			Case "BYTE"
				Return CByte(Value)
			Case "DATE"
				Return CDate(Value)
			Case "DATETIME"
				Return CDate(Value)
			Case "DECIMAL"
				Return CDec(Value)
			Case "SINGLE"
				Return CSng(Value)
			Case "DOUBLE"
				Return CDbl(Value)
			Case "LONG", "INT64"
				Return CLng(Value)
			Case Else
				Throw New Exception("Conversione al tipo " & Type.Name & " non supportata da ConvertType")
		End Select
	End Function

	'''<summary>Informazioni di versione dell'assembly chiamante.</summary>
	Public Shared ReadOnly Property AppVersionInfo() As FileVersionInfo
		Get
			' Both this property and AppVersion read the file version of the calling assembly, so
			' a call made from a DLL reports that DLL.
			Return FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetCallingAssembly.Location)
		End Get
	End Property

	'''<summary>Versione del file dell'assembly chiamante.</summary>
	Public Shared ReadOnly Property AppVersion() As String
		Get
			Return FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetCallingAssembly.Location).FileVersion
		End Get
	End Property

	''' <summary>
	''' Returns the first direct child whose Text equals the given text. Nested submenus are not
	''' searched, and Nothing means no match. The ContextMenu overload below does the same for a
	''' context menu's top level.
	''' </summary>
	Public Shared ReadOnly Property MenuSubItem(ByVal MenuItem As MenuItem, ByVal MenuSubItemText As String) As MenuItem
		Get
			Dim mi As MenuItem
			For Each mi In MenuItem.MenuItems
				If mi.Text = MenuSubItemText Then Return mi
			Next
			Return Nothing
		End Get
	End Property
	Public Shared ReadOnly Property MenuSubItem(ByVal ContextMenu As ContextMenu, ByVal MenuSubItemText As String) As MenuItem
		Get
			Dim mi As MenuItem
			For Each mi In ContextMenu.MenuItems
				If mi.Text = MenuSubItemText Then Return mi
			Next
			Return Nothing
		End Get
	End Property

	''' <summary>
	''' Code holds the digits without the check digit. Digits in odd positions counted from the
	''' right, starting with the rightmost, weigh 3, and the others weigh 1. Example "123": (3 + 1)
	''' * 3 = 12, plus 2 gives 14, and the digit is 6. Any non-digit makes Integer.Parse throw.
	''' </summary>
	Public Shared Function CalcCheckDigitMOD10(ByVal Code As String) As Char
		Dim n As Integer, iSum As Integer = 0
		'Cifre in posizione dispari partendo da destra (peso 3)
		For n = Code.Length - 1 To 0 Step -2
			iSum += Integer.Parse(Code.Substring(n, 1))
		Next
		iSum = iSum * 3
		'Cifre in posizione pari partendo da destra (peso 1)
		For n = Code.Length - 2 To 0 Step -2
			iSum += Integer.Parse(Code.Substring(n, 1))
		Next
		' Mod binds tighter than minus, so this is (10 - sum Mod 10) Mod 10. The outer Mod turns a
		' sum already divisible by 10 into 0 instead of 10.
		Return CStr((10 - iSum Mod 10) Mod 10)
	End Function

	'''<summary>Get a null-safe String conversion.</summary>
	'''<param name="StrObject">String object to convert.</param>
	'''<returns>The String if StrObject is present, else an empty string.</returns>
	Public Shared Function CStrNull(ByVal StrObject As Object) As String
		If StrObject Is Nothing OrElse IsDBNull(StrObject) Then
			Return ""
		Else
			Return CStr(StrObject)
		End If
	End Function

	'''<summary>Method for checking if a passed string can be safely passed to the 
	'''Val function.</summary>
	'''<param name="NumStr">The string containing the number ((pre/post)cededd by/followed by
	'''blank characters).</param>
	'''<returns>True if it is a number, else False.</returns>
	Public Shared Function CheckNumericStr(ByVal NumStr As String) As Boolean
		' Nothing and blank strings are rejected before IsNumeric, so the ConvertTo* parsers that
		' call this fall back to their default for them.
		If NumStr Is Nothing Then Return False
		NumStr = NumStr.Trim
		Return NumStr <> "" AndAlso IsNumeric(NumStr)
	End Function

	'''<summary>Returns a value in a certain position of an inline specified value collection.</summary>
	'''<param name="NumericValue">A numeric value containing the desired value's index (0 based).</param>
	'''<param name="Values">The list of values among which select the one to return.</param>
	'''<returns>The requested value at position #pos in the values list.</returns>
	Public Shared Function SelectValue(ByVal NumericValue As Short, ByVal ParamArray Values() As Object) As Object
		' Values is 0-based, and an index outside it makes the array access throw.
		Return Values(NumericValue)
	End Function

	'''<summary>Method for checking if an object has a valid value or is simply a 'null or nothing' Database 
	'''value.</summary>
	'''<param name="Value">The value to check (null allowed).</param>
	'''<param name="ValueIfNull">The value to return if a 'null or nothing' Database value has been passed.</param>
	'''<returns>If Value represents a valid value, Value itself is returned, else ValueIfNull is returned instead.</returns>
	Public Shared Function IsNull(ByVal Value As Object, ByVal ValueIfNull As Object) As Object
		If Value Is Nothing OrElse Value Is DBNull.Value Then Return ValueIfNull Else Return Value
	End Function

	'''<summary>Check if the passed object is null (not assigned) or is DBNull.</summary>
	'''<param name="Value">Value to check for null (or DBNull)</param>
	'''<returns>Trus if Value is nothingor DBNull, else False</returns>
	Public Shared Function IsNull(ByVal Value As Object) As Boolean
		Return Value Is Nothing OrElse Value Is DBNull.Value
	End Function

	'''<summary>Convert a string (commonly from Database) encapsulated by apix to a normal string.</summary>
	'''<param name="StringWithApix">String encapsulated by apix.</param>
	'''<returns>The same string without the leading and trailing apix.</returns>
	Public Shared Function StringDeApix(ByVal StringWithApix As String) As String
		' Only the first character is tested, for a double quote or an apostrophe. On a match both
		' the first and the last character are removed, so "'abc'" gives "abc". Strings shorter
		' than two characters come back unchanged.
		If StringWithApix.Length >= 2 AndAlso (StringWithApix.StartsWith(ControlChars.Quote) Or StringWithApix.StartsWith("'")) Then
			Return StringWithApix.Substring(1, StringWithApix.Length - 2)
		Else
			Return StringWithApix
		End If
	End Function

	Public Enum ByteArrayStringFormat As Integer
		[Decimal] = 0 : Hexadecimal = 1
	End Enum
	''' <summary>
	''' Decimal writes each byte as three digits and hexadecimal as two uppercase digits, so {7,
	''' 255} gives "007 255" or "07 FF". Spaces go only between bytes.
	''' </summary>
	Public Shared Function ByteArrayToString(ByVal Bytes As Byte(), ByVal Format As ByteArrayStringFormat, Optional ByVal SpacesBetweenBytes As Boolean = True) As String
		Dim sb As New System.Text.StringBuilder
		For n As Integer = 0 To Bytes.Length - 1
			If SpacesBetweenBytes AndAlso n > 0 Then sb.Append(" ")
			Select Case Format
				Case ByteArrayStringFormat.Decimal
					sb.Append(Bytes(n).ToString("000"))
				Case ByteArrayStringFormat.Hexadecimal
					sb.Append(Bytes(n).ToString("X2"))
			End Select
		Next
		Return sb.ToString
	End Function

	'''<summary>Get SQLException error message (raised from CLR .Net SQL commands) remoing everything
	'''illegible from end user.</summary>
	'''<param name="Ex">SqlExcpetion object to clean.</param>
	'''<param name="ShowCLRPrefix">Specify if message prefix with CLR define type name is shown.</param>
	'''<param name="ShowFirstSQLMessage">If false, shows the last SQL message in stack, else the first.</param>
	'''<returns>The cleaned error message.</returns>
	Public Shared Function GetSQLCLRExceptionMessage(ByVal Ex As SqlClient.SqlException, ByVal ShowCLRPrefix As Boolean, Optional ByVal ShowFirstSQLMessage As Boolean = False) As String
		' Ex.Message is used when ShowFirstSQLMessage is False; otherwise the first entry of
		' Errors supplies the text. The string overload then cleans it.
		Return GetSQLCLRExceptionMessage(If(ShowFirstSQLMessage, Ex.Errors(0).Message, Ex.Message), ShowCLRPrefix)
	End Function
	'''<summary>Get SQLException error message (raised from CLR .Net SQL commands) remoing everything
	'''illegible from end user.</summary>
	'''<param name="Message">SqlExcpetion message to clean.</param>
	'''<param name="ShowCLRPrefix">Specify if message prefix with CLR define type name is shown.</param>
	'''<returns>The cleaned error message.</returns>
	Public Shared Function GetSQLCLRExceptionMessage(ByVal Message As String, ByVal ShowCLRPrefix As Boolean) As String
		Dim LinePos As Integer, n As Integer = 1
		Dim Lines() As String = Split(Message, vbCrLf, , CompareMethod.Binary)
		Dim l As String

		If Lines.Length > 1 Then
			Do While n < Lines.Length
				Lines(n) = Lines(n).TrimStart
				If Lines(n).StartsWith("System.") AndAlso Lines(n).Length > "System.".Length Then
					LinePos = Lines(n).IndexOf(": ")
					If LinePos >= 0 AndAlso LinePos < Lines(n).Length - 1 AndAlso Lines(n).Substring(LinePos + 2).Trim <> "" Then
						l = Lines(n).Substring(LinePos + 2)
						If ShowCLRPrefix Then
							Return l
						Else
							LinePos = l.IndexOf(": ")
							If LinePos > -1 Then l = l.Substring(LinePos + 2)
							Return l
						End If
					End If
				End If
				n += 1
			Loop
			Return Message
		Else
			Return Message
		End If
	End Function

	''' <summary>
	''' Only Input and InputOutput parameters receive the value; Output and ReturnValue parameters
	''' keep theirs.
	''' </summary>
	Public Shared Sub CommandSetAllParams(ByVal DBCmd As IDbCommand, ByVal Value As Object)
		Dim p As IDataParameter
		For Each p In DBCmd.Parameters
			If p.Direction = ParameterDirection.Input Or p.Direction = ParameterDirection.InputOutput Then p.Value = Value
		Next
	End Sub

	''' <summary>
	''' Any row in Added, Modified or Deleted state counts as a change, and the scan stops at the
	''' first such row.
	''' </summary>
	Public Shared Function DataTableHasChanges(ByVal DT As DataTable) As Boolean
		Dim dr As DataRow
		For Each dr In DT.Rows
			If dr.RowState <> DataRowState.Unchanged Then Return True
		Next
		Return False
	End Function

	''' <summary>
	''' Uses the largest unit that the size strictly exceeds, in 1024-based steps. GB and MB show
	''' two decimals and KB shows none, so 1600 gives "2 KB". Exactly 1024 stays in bytes as "1,024
	''' B", with separators from the current culture.
	''' </summary>
	Public Shared Function GetByteSize(ByVal ByteSize As Integer) As String
		If ByteSize > 1073741824 Then Return CSng(ByteSize / 1073741824).ToString("#,0.00") & " GB"
		If ByteSize > 1048576 Then Return CSng(ByteSize / 1048576).ToString("#,0.00") & " MB"
		If ByteSize > 1024 Then Return CSng(ByteSize / 1024).ToString("#,0") & " KB"
		Return ByteSize.ToString("#,0") & " B"
	End Function
	''' <summary>
	''' Long overload with the same thresholds, for sizes beyond the Integer range.
	''' </summary>
	Public Shared Function GetByteSize(ByVal ByteSize As Long) As String
		If ByteSize > 1073741824 Then Return CSng(ByteSize / 1073741824).ToString("#,0.00") & " GB"
		If ByteSize > 1048576 Then Return CSng(ByteSize / 1048576).ToString("#,0.00") & " MB"
		If ByteSize > 1024 Then Return CSng(ByteSize / 1024).ToString("#,0") & " KB"
		Return ByteSize.ToString("#,0") & " B"
	End Function

	''' <summary>
	''' True only when every character appears in CharactersToAllow; an empty string passes.
	''' </summary>
	Public Shared Function CheckStringChars(ByVal StringToCheck As String, ByVal CharactersToAllow As String) As Boolean
		Dim c As Char
		For Each c In StringToCheck.ToCharArray
			If CharactersToAllow.IndexOf(c) = -1 Then Return False
		Next
		Return True
	End Function

	''' <summary>
	''' Retries every 250 ms by default.
	''' </summary>
	Public Shared Function WaitFile(ByVal Filename As String, ByVal mSecTimeout As Integer) As Boolean
		Return WaitFile(Filename, mSecTimeout, 250)
	End Function
	''' <summary>
	''' Keeps trying to open the file for reading while allowing others only to read. The open fails
	''' while another handle writes to the file or while the file is missing, so this also waits for
	''' a file to appear. The handle is closed at once in Finally. The time limit is tested after
	''' each attempt, so at least one attempt is made even with a zero timeout.
	''' </summary>
	Public Shared Function WaitFile(ByVal Filename As String, ByVal mSecTimeout As Integer, ByVal mSecRetry As Integer) As Boolean
		Dim fs As IO.FileStream = Nothing
		Dim TimeLimit As Date = Now.AddMilliseconds(mSecTimeout)
		Do
			Try
				fs = New IO.FileStream(Filename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
				Return True
			Catch ex As Exception
				'File opened by someone else: wait and retry
				If mSecRetry > 0 Then Threading.Thread.Sleep(mSecRetry)
			Finally
				If fs IsNot Nothing Then
					fs.Close()
					fs = Nothing
				End If
			End Try
		Loop Until Now >= TimeLimit
		Return False
	End Function

	'''<summary>Format Db field before putting to UI.</summary>
	'''<param name="FieldValue">Db Field to format.</param>
	'''<returns>Formatted field.</returns>
	Public Shared Function DBFormat(ByVal FieldValue As Object) As String
		Return DBFormat(FieldValue, Nothing, "")
	End Function
	'''<summary>Format Db field using passed format before putting to UI.</summary>
	'''<param name="FieldValue">Db Field to format.</param>
	'''<param name="Format">Format to use to convert to string.</param>
	'''<returns>Formatted field.</returns>
	Public Shared Function DBFormat(ByVal FieldValue As Object, ByVal Format As String) As String
		Return DBFormat(FieldValue, Format, "")
	End Function
	'''<summary>Format Db field using passed format before putting to UI. Return passed default value
	'''if null (or DBNull)</summary>
	'''<param name="FieldValue">Db Field to format.</param>
	'''<param name="Format">Format to use to convert to string.</param>
	'''<param name="ValueIfNull">Value returned if FieldValue is null (or DBNull).</param>
	'''<returns>Formatted field or ValueIfNull if Fieldvalue is null or DBNull.</returns>
	Public Shared Function DBFormat(ByVal FieldValue As Object, ByVal Format As String, ByVal ValueIfNull As String) As String
		' Nothing and DBNull give ValueIfNull. With no format the value goes through a VB String
		' conversion. Otherwise it goes through a composite item such as "{0:N2}", which shows 3.5
		' as "3.50" under the current culture.
		If FieldValue IsNot Nothing AndAlso FieldValue IsNot DBNull.Value Then
			If Format Is Nothing OrElse Format = "" Then
				Return CType(FieldValue, String)
			Else
				Return String.Format("{0:" & Format & "}", FieldValue)
			End If
		Else
			Return ValueIfNull
		End If
	End Function

	''' <summary>
	''' Maps a stored value to a check-box state. TriState True and False become Checked and
	''' Unchecked, and UseDefault becomes Indeterminate. For other values, Nothing and DBNull give
	''' Indeterminate, and anything convertible to Boolean gives Checked or Unchecked.
	''' </summary>
	Public Shared Function GetCheckState(ByVal FieldValue As Object) As System.Windows.Forms.CheckState
		If FieldValue IsNot Nothing AndAlso FieldValue.GetType Is GetType(Microsoft.VisualBasic.TriState) Then
			Select Case CType(FieldValue, Microsoft.VisualBasic.TriState)
				Case TriState.False : Return CheckState.Unchecked
				Case TriState.True : Return CheckState.Checked
				Case Else : Return CheckState.Indeterminate
			End Select
		Else
			If FieldValue Is Nothing OrElse FieldValue Is DBNull.Value Then
				Return CheckState.Indeterminate
			ElseIf CType(FieldValue, Boolean) Then
				Return CheckState.Checked
			Else
				Return CheckState.Unchecked
			End If
		End If
	End Function
	''' <summary>
	''' Reverse of GetCheckState. Indeterminate, Nothing and DBNull give UseDefault.
	''' </summary>
	Public Shared Function GetTristate(ByVal FieldValue As Object) As Microsoft.VisualBasic.TriState
		If FieldValue IsNot Nothing AndAlso FieldValue.GetType Is GetType(System.Windows.Forms.CheckState) Then
			Select Case CType(FieldValue, System.Windows.Forms.CheckState)
				Case CheckState.Checked : Return TriState.True
				Case CheckState.Unchecked : Return TriState.False
				Case CheckState.Indeterminate : Return TriState.UseDefault
				Case Else : Return TriState.UseDefault
			End Select
		Else
			If FieldValue Is Nothing OrElse FieldValue Is DBNull.Value Then
				Return TriState.UseDefault
			ElseIf CType(FieldValue, Boolean) Then
				Return TriState.True
			Else
				Return TriState.False
			End If
		End If
	End Function

	''' <summary>
	''' Prepares a UI value for storage. Nothing, Indeterminate and UseDefault become DBNull;
	''' checked and true states become True; unchecked and false states become False. Any other
	''' value passes through unchanged.
	''' </summary>
	Public Shared Function GetDBValue(ByVal Value As Object) As Object
		If Value Is Nothing OrElse Value Is DBNull.Value Then Return DBNull.Value
		If Value.GetType Is GetType(System.Windows.Forms.CheckState) Then
			Select Case CType(Value, CheckState)
				Case CheckState.Checked : Return True
				Case CheckState.Unchecked : Return False
				Case Else : Return DBNull.Value
			End Select
		ElseIf Value.GetType Is GetType(TriState) Then
			Select Case CType(Value, TriState)
				Case TriState.True : Return True
				Case TriState.False : Return False
				Case Else : Return DBNull.Value
			End Select
		Else
			Return Value
		End If
	End Function

	'''<summary>Check a couple of values are equals: manage DBNull too.</summary>
	'''<param name="Field1">First field to compare.</param>
	'''<param name="Field2">Second fiedl to compare.</param>
	'''<returns>True if they are equals (but not of the same type!</returns>
	Public Shared Function DBFieldsAreEqual(ByVal Field1 As Object, ByVal Field2 As Object) As Boolean
		' Two DBNull values are equal, and a single DBNull never equals anything. Otherwise
		' Object.Equals decides, which for boxed numbers also compares the type, so Integer 1 and
		' Long 1 are not equal.
		If Field1 IsNot DBNull.Value OrElse Field2 IsNot DBNull.Value Then
			If Field1 Is DBNull.Value OrElse Field2 Is DBNull.Value Then
				Return False
			Else
				Return Object.Equals(Field1, Field2)
			End If
		Else
			Return True
		End If
	End Function

	''' <summary>
	''' Encodes each character's Asc code as three decimal digits or as at least two hex digits, so
	''' "A" gives "065" or "41".
	''' </summary>
	Public Shared Function StringToHexString(ByVal Str As String, ByVal Format As ByteArrayStringFormat, Optional ByVal SpacesBetweenBytes As Boolean = True) As String
		Dim sb As New System.Text.StringBuilder
		Dim HexStr As String, c() As Char
		c = Str.ToCharArray
		For n As Integer = 0 To c.Length - 1
			If SpacesBetweenBytes AndAlso n > 0 Then sb.Append(" ")
			Select Case Format
				Case ByteArrayStringFormat.Decimal
					sb.Append(Asc(c(n)).ToString("000"))
				Case ByteArrayStringFormat.Hexadecimal
					HexStr = Hex(Asc(c(n)))
					If HexStr.Length = 1 Then HexStr = "0" & HexStr
					sb.Append(HexStr)
			End Select
		Next
		Return sb.ToString
	End Function

	'''<summary>Set the enabled property for all the controls which implement the enabled property.</summary>
	'''<param name="MainControl">Container of the controls to apply the property.</param>
	Public Shared WriteOnly Property AllControlsEnabled(ByVal MainControl As Control) As Boolean
		Set(ByVal value As Boolean)
			' Types are tested exactly. The listed input controls, plus three matched by full type
			' name, are enabled or disabled themselves. A DataGridView is made read-only and
			' refuses row adds and deletes instead of being disabled. Any other control is left as
			' it is while the setting goes recursively to its children, so a TextBox subclass is
			' treated as a container.
			Dim ctlType As Type = MainControl.GetType

			If ctlType Is GetType(TextBox) OrElse ctlType Is GetType(DateTimePicker) OrElse ctlType Is GetType(ComboBox) OrElse ctlType Is GetType(CheckBox) OrElse _
			  ctlType.FullName = "ZENMEFEN.WinForms.NullableDateTimePicker" OrElse _
			  ctlType.FullName = "ZENMEFEN.WinForms.BrowsableTextbox" OrElse _
			  ctlType.FullName = "ZENMEFEN.WinForms.NumericTextbox" OrElse _
			  ctlType Is GetType(NumericUpDown) Then
				MainControl.Enabled = value
			ElseIf ctlType Is GetType(DataGridView) Then
				With DirectCast(MainControl, DataGridView)
					.ReadOnly = Not value
					.AllowUserToAddRows = value
					.AllowUserToDeleteRows = value
				End With

			Else
				For Each c As Control In MainControl.Controls
					AllControlsEnabled(c) = value
				Next
			End If
		End Set
	End Property

	'''<summary>Set the readonly state for all the controls which support it.</summary>
	'''<param name="MainControl">Container of the controls to apply the property.</param>
	'''<remarks>Datagridview are correctly setted as readonly.</remarks>
	Public Shared WriteOnly Property AllControlsReadonly(ByVal MainControl As Control) As Boolean
		Set(ByVal value As Boolean)

			' A TextBox uses its own ReadOnly property. The other listed types are disabled
			' instead, and a DataGridView is handled as in AllControlsEnabled with the flag
			' inverted. Any other control passes the setting on to its children.
			Dim ctlType As Type = MainControl.GetType
			If ctlType Is GetType(TextBox) Then
				DirectCast(MainControl, TextBox).ReadOnly = value
			ElseIf ctlType Is GetType(DateTimePicker) OrElse ctlType Is GetType(ComboBox) OrElse ctlType Is GetType(CheckBox) OrElse _
			  ctlType.FullName = "ZENMEFEN.WinForms.NullableDateTimePicker" OrElse _
			  ctlType.FullName = "ZENMEFEN.WinForms.BrowsableTextbox" OrElse _
			  ctlType.FullName = "ZENMEFEN.WinForms.NumericTextbox" OrElse _
			  ctlType Is GetType(NumericUpDown) Then
				MainControl.Enabled = Not value
			ElseIf ctlType Is GetType(DataGridView) Then
				With DirectCast(MainControl, DataGridView)
					.ReadOnly = value
					.AllowUserToAddRows = Not value
					.AllowUserToDeleteRows = Not value
				End With
			Else
				For Each c As Control In MainControl.Controls
					AllControlsReadonly(c) = value
				Next
			End If
		End Set
	End Property

	Public Shared Function ConvertToString(ByVal Value As Boolean) As String
		Return CStr(IIf(Value, "True", "False"))
	End Function
	''' <summary>
	''' Accepts trimmed, case-insensitive tokens in English and Italian, with "-1" counted as true.
	''' Anything else, including Nothing, yields DefaultValue. IsBoolean lists the same tokens, so
	''' the two must be changed together.
	''' </summary>
	Public Shared Function ConvertToBoolean(ByVal Value As String, ByVal DefaultValue As Boolean) As Boolean
		Try
			If Value Is Nothing Then Return DefaultValue
			Value = Value.Trim.ToUpper
			Select Case Value

				Case "0", "OFF", "NO", "FALSE", "FALSO" : Return False
				Case "-1", "1", "ON", "YES", "TRUE", "SI", "VERO" : Return True
				Case Else : Return DefaultValue
			End Select
		Catch
			Return DefaultValue
		End Try
	End Function
	''' <summary>
	''' Uses the whole Byte range; the four-argument form narrows it.
	''' </summary>
	Public Shared Function ConvertToByte(ByVal Value As String, ByVal DefaultValue As Byte) As Byte
		Return ConvertToByte(Value, Byte.MinValue, Byte.MaxValue, DefaultValue)
	End Function
	''' <summary>
	''' Every ConvertTo* overload with limits works the same way. CheckNumericStr screens the text,
	''' and the VB conversion rounds fractions to the nearest even integer, so CByte("2.5") is 2.
	''' Overflow lands in Catch, and a result outside MinValue..MaxValue gives DefaultValue.
	''' Example: ConvertToInt32(" 42 ", 0, 10, -1) returns -1.
	''' </summary>
	Public Shared Function ConvertToByte(ByVal Value As String, ByVal MinValue As Byte, ByVal MaxValue As Byte, ByVal DefaultValue As Byte) As Byte
		Try
			If CheckNumericStr(Value) Then
				Dim Res As Byte = CByte(Value)
				If Res >= MinValue AndAlso Res <= MaxValue Then Return Res Else Return DefaultValue
			Else
				Return DefaultValue
			End If
		Catch
			Return DefaultValue
		End Try
	End Function
	Public Shared Function ConvertToInt16(ByVal Value As String, ByVal DefaultValue As Short) As Short
		Return ConvertToInt16(Value, Short.MinValue, Short.MaxValue, DefaultValue)
	End Function
	''' <summary>
	''' Same path as ConvertToByte, with the Short range and CShort rounding.
	''' </summary>
	Public Shared Function ConvertToInt16(ByVal Value As String, ByVal MinValue As Short, ByVal MaxValue As Short, ByVal DefaultValue As Short) As Short
		Try
			If CheckNumericStr(Value) Then
				Dim Res As Short = CShort(Value)
				If Res >= MinValue AndAlso Res <= MaxValue Then Return Res Else Return DefaultValue
			Else
				Return DefaultValue
			End If
		Catch ' If string not numeric or too big
			Return DefaultValue
		End Try
	End Function
	Public Shared Function ConvertToInt32(ByVal Value As String, ByVal DefaultValue As Integer) As Integer
		Return ConvertToInt32(Value, Integer.MinValue, Integer.MaxValue, DefaultValue)
	End Function
	''' <summary>
	''' Same path as ConvertToByte, with the Integer range and CInt rounding.
	''' </summary>
	Public Shared Function ConvertToInt32(ByVal Value As String, ByVal MinValue As Integer, ByVal MaxValue As Integer, ByVal DefaultValue As Integer) As Integer
		Try
			If CheckNumericStr(Value) Then
				Dim Res As Integer = CInt(Value)
				If Res >= MinValue AndAlso Res <= MaxValue Then Return Res Else Return DefaultValue
			Else
				Return DefaultValue
			End If
		Catch ' If string not numeric or too big
			Return DefaultValue
		End Try
	End Function
	Public Shared Function ConvertToInt64(ByVal Value As String, ByVal DefaultValue As Long) As Long
		Return ConvertToInt64(Value, Long.MinValue, Long.MaxValue, DefaultValue)
	End Function
	''' <summary>
	''' Same path as ConvertToByte, with the Long range and CLng rounding.
	''' </summary>
	Public Shared Function ConvertToInt64(ByVal Value As String, ByVal MinValue As Long, ByVal MaxValue As Long, ByVal DefaultValue As Long) As Long
		Try
			If CheckNumericStr(Value) Then
				Dim Res As Long = CLng(Value)
				If Res >= MinValue AndAlso Res <= MaxValue Then Return Res Else Return DefaultValue
			Else
				Return DefaultValue
			End If
		Catch ' If string not numeric or too big
			Return DefaultValue
		End Try
	End Function
	Public Shared Function ConvertToDecimal(ByVal Value As String, ByVal DefaultValue As Decimal) As Decimal
		Return ConvertToDecimal(Value, Decimal.MinValue, Decimal.MaxValue, DefaultValue)
	End Function
	''' <summary>
	''' CDec keeps fractions, so the limits are checked against the exact decimal value.
	''' </summary>
	Public Shared Function ConvertToDecimal(ByVal Value As String, ByVal MinValue As Decimal, ByVal MaxValue As Decimal, ByVal DefaultValue As Decimal) As Decimal
		Try
			If CheckNumericStr(Value) Then
				Dim Res As Decimal = CDec(Value)
				If Res >= MinValue AndAlso Res <= MaxValue Then Return Res Else Return DefaultValue
			Else
				Return DefaultValue
			End If
		Catch ' If string not numeric or too big
			Return DefaultValue
		End Try
	End Function

	''' <summary>
	''' Keeps the first CharCount characters; shorter strings come back as they are.
	''' </summary>
	Public Shared Function StrTruncate(ByVal Str As String, ByVal CharCount As Integer) As String
		If Str.Length > CharCount Then Return Str.Substring(0, CharCount) Else Return Str
	End Function

	''' <summary>
	''' With a positive width, each string is fitted by FixWidth as text, cut or space-padded, so
	''' ("ab", "cdef") at width 3 gives "ab cde". A width of 0 or less just concatenates.
	''' </summary>
	Public Shared Function StrCombine(ByVal SingleStrLen As Integer, ByVal ParamArray Strings() As String) As String
		Dim sb As New Text.StringBuilder, s As String
		For Each s In Strings
			If SingleStrLen > 0 Then sb.Append(FixWidth(s, SingleStrLen)) Else sb.Append(s)
		Next
		Return sb.ToString
	End Function
	'''<summary>Concatenate a series of strings with a separator char between. Useful for constructing lists.</summary>
	'''<param name="SeparatorStr">Separator string between strings (ex. "," will construct this list "1,3,4").</param>
	'''<param name="Strings">Strings to concatenate.</param>
	'''<returns>The concatenated string list.</returns>
	Public Shared Function StrCombine(ByVal SeparatorStr As String, ByVal ParamArray Strings() As String) As String
		Dim s As String, first As Boolean = True, sb As New StringBuilder
		For Each s In Strings
			If Not first Then sb.Append(SeparatorStr)
			sb.Append(s)
			first = False
		Next
		Return sb.ToString
	End Function
	''' <summary>
	''' With a positive width, each string is upper-cased before FixWidth fits it.
	''' </summary>
	Public Shared Function StrCombineUppercase(ByVal SingleStrLen As Integer, ByVal ParamArray Strings() As String) As String
		Dim sb As New Text.StringBuilder, s As String
		For Each s In Strings
			If SingleStrLen > 0 Then sb.Append(FixWidth(s.ToUpper, SingleStrLen)) Else sb.Append(s)
		Next
		Return sb.ToString
	End Function

	''' <summary>
	''' Each character of the array is removed everywhere through the single-character overload, so
	''' "a-b.c" with '-' and '.' gives "abc".
	''' </summary>
	Public Shared Function StrRemove(ByVal SourceStr As String, ByVal CharsToRemove As Char()) As String
		For n As Integer = 0 To CharsToRemove.GetUpperBound(0)
			SourceStr = StrRemove(SourceStr, CharsToRemove(n))
		Next
		Return SourceStr
	End Function

	''' <summary>
	''' Same as the array overload, taking the characters to remove from a string.
	''' </summary>
	Public Shared Function StrRemove(ByVal SourceStr As String, ByVal CharsToRemove As String) As String
		For n As Integer = 0 To CharsToRemove.Length - 1
			SourceStr = StrRemove(SourceStr, CharsToRemove(n))
		Next
		Return SourceStr
	End Function

	''' <summary>
	''' Removes every occurrence, searching again from the start after each removal.
	''' </summary>
	Public Shared Function StrRemove(ByVal SourceStr As String, ByVal CharToRemove As Char) As String
		Dim CharPos As Integer
		Do
			CharPos = SourceStr.IndexOf(CharToRemove)
			If CharPos >= 0 Then SourceStr = SourceStr.Remove(CharPos, 1)
		Loop While CharPos >= 0
		Return SourceStr
	End Function

	''' <summary>
	''' True when the top visible item lies within the last screenful. The number of visible rows is
	''' estimated as the control height divided by the first item's height. Example: 100 items,
	''' height 170 and rows 17 high give 10 rows, so the result is True once TopItem.Index passes
	''' 89.
	''' </summary>
	Public Shared Function ShouldScrollListView(ByVal LV As System.Windows.Forms.ListView) As Boolean
		If LV.Items.Count > 0 Then
			Return LV.TopItem.Index > LV.Items.Count - 1 - LV.Height / LV.Items(0).Bounds.Height
		End If
		Return False
	End Function

	'''<summary>Join all the String parameters with the specified separator. Useful for creating a list
	'''of strings.</summary>
	'''<param name="Separator">Separator to put between strings.</param>
	'''<param name="Strings">List of strings Strings to join.</param>
	'''<returns>The joined string.</returns>
	Public Shared Function Join(ByVal Separator As String, ByVal ParamArray Strings() As String) As String
		Dim s As String, first As Boolean = True, sb As New System.Text.StringBuilder
		For Each s In Strings
			If Not first Then sb.Append(Separator)
			sb.Append(s)
			first = False
		Next
		Return sb.ToString
	End Function
	''' <summary>
	''' Same as the ParamArray Join, but for any IList. Elements are converted to String as they are
	''' enumerated.
	''' </summary>
	Public Shared Function Join(ByVal Separator As String, ByVal Strings As IList) As String
		Dim s As String, first As Boolean = True, sb As New System.Text.StringBuilder
		For Each s In Strings
			If Not first Then sb.Append(Separator)
			sb.Append(s)
			first = False
		Next
		Return sb.ToString
	End Function

	''' <summary>
	''' Hex-dumps Buffer in rows of Columns bytes. With IncludeRowHexAddress, each row starts with
	''' "0x" and the address of its first byte, zero-padded to AddressCharsAlign hex digits.
	''' Example: {1, 2, 255} with 2 columns and FirstAddress 16 gives "0x0010: 01 02" and "0x0012:
	''' FF" on two lines.
	''' </summary>
	Public Shared Function ByteArrayToString(ByVal Buffer() As Byte, ByVal Columns As Integer, ByVal IncludeRowHexAddress As Boolean, Optional ByVal FirstAddress As Integer = 0, Optional ByVal AddressCharsAlign As Short = 4) As String
		Dim sb As New System.Text.StringBuilder
		Dim n As Integer, ad As Integer, s As String
		ad = FirstAddress
		For n = 0 To Buffer.Length - 1
			If n Mod Columns = 0 Then
				If n > 0 Then sb.Append(vbCrLf)
				If IncludeRowHexAddress Then
					s = Hex(ad)
					Do While s.Length < AddressCharsAlign
						s = "0" & s
					Loop
					sb.Append("0x")
					sb.Append(s)
					sb.Append(": ")
				End If
			Else
				sb.Append(" ")
			End If
			s = Hex(Buffer(n))
			If s.Length < 2 Then s = "0" & s
			sb.Append(s)
			' ad advances with every byte, not with every row, so each row label is FirstAddress
			' plus the index of that row's first byte.
			ad = ad + 1
		Next n
		Return sb.ToString
	End Function

	Public Enum DateTimePickerActionIfInvalidEnum As Integer
		ChangeValue = 0 : ChangeMinMaxDates = 1
	End Enum
	''' <summary>
	''' A date inside MinDate..MaxDate is assigned directly. A date outside is either clamped to the
	''' nearest limit (ChangeValue) or assigned after that limit has been moved to it
	''' (ChangeMinMaxDates).
	''' </summary>
	Public Shared Property DateTimePickerValue(ByVal DateTimePicker As DateTimePicker, Optional ByVal ActionIfInvalid As DateTimePickerActionIfInvalidEnum = DateTimePickerActionIfInvalidEnum.ChangeValue) As DateTime
		Get
			Return DateTimePicker.Value
		End Get
		Set(ByVal value As DateTime)
			If (value <= DateTimePicker.MaxDate) And _
			  (value >= DateTimePicker.MinDate) Then
				DateTimePicker.Value = value
			Else
				Select Case ActionIfInvalid
					Case DateTimePickerActionIfInvalidEnum.ChangeValue
						If value < DateTimePicker.MinDate Then DateTimePicker.Value = DateTimePicker.MinDate Else DateTimePicker.Value = DateTimePicker.MaxDate
					Case DateTimePickerActionIfInvalidEnum.ChangeMinMaxDates
						If value < DateTimePicker.MinDate Then DateTimePickerMinDate(DateTimePicker) = value Else DateTimePickerMaxDate(DateTimePicker) = value
						DateTimePicker.Value = value
				End Select
			End If
		End Set
	End Property
	Public Shared Property DateTimePickerMaxDate(ByVal DateTimePicker As DateTimePicker) As DateTime
		Get
			Return DateTimePicker.MaxDate
		End Get
		Set(ByVal value As DateTime)
			' The steps keep the three values consistent: MinDate is pulled down first and Value
			' clamped before MaxDate is lowered.
			If DateTimePicker.MinDate > value Then DateTimePicker.MinDate = value
			If DateTimePicker.Value > value Then DateTimePicker.Value = value
			DateTimePicker.MaxDate = value
		End Set
	End Property
	Public Shared Property DateTimePickerMinDate(ByVal DateTimePicker As DateTimePicker) As DateTime
		Get
			Return DateTimePicker.MinDate
		End Get
		Set(ByVal value As DateTime)
			' Mirror of the MaxDate setter: MaxDate is raised and Value moved up before MinDate
			' changes.
			If DateTimePicker.MaxDate < value Then DateTimePicker.MaxDate = value
			If DateTimePicker.Value < value Then DateTimePicker.Value = value
			DateTimePicker.MinDate = value
		End Set
	End Property

	'''<summary>Performs a case-insensitive search on the passed array.</summary>
	'''<param name="Items">Items to scan (case insensitive).</param>
	'''<param name="ItemToCheck">Item to check (case insensitive).</param>
	'''<returns>True if ItemToCheck is found in Items (case insensitive).</returns>
	Public Shared Function ContainsCI(ByVal Items() As String, ByVal ItemToCheck As String) As Boolean
		Dim i As String
		For Each i In Items
			' String.Compare with ignoreCase True uses the current culture's rules.
			If String.Compare(i, ItemToCheck, True) = 0 Then Return True
		Next
		Return False
	End Function

	''' <summary>
	''' Rnd returns a value in [0, 1), so scaling by the range size plus one and truncating yields
	''' every integer from MinValue to MaxValue inclusive. For 0 to 9 it truncates 10 * Rnd.
	''' </summary>
	Public Shared Function GetRandomValue(ByVal MinValue As Long, ByVal MaxValue As Long) As Long
		Return CLng(Int((MaxValue - MinValue + 1) * Rnd() + MinValue))
	End Function
	''' <summary>
	''' Integer version of the same formula; the Double from Int is narrowed on return.
	''' </summary>
	Public Shared Function GetRandomValue(ByVal MinValue As Integer, ByVal MaxValue As Integer) As Integer
		Return Int((MaxValue - MinValue + 1) * Rnd() + MinValue)
	End Function

	''' <summary>
	''' Builds NumLen random decimal digits. Leading zeros are kept, because the result is a string.
	''' </summary>
	Public Shared Function GetRandomNum(ByVal NumLen As Integer) As String
		Dim n As Integer, sb As New Text.StringBuilder
		For n = 1 To NumLen
			sb.Append(SHA.GetRandomValue(0, 9))
		Next n
		Return sb.ToString
	End Function

	''' <summary>
	''' Each byte is drawn from 0 to 255 with GetRandomValue.
	''' </summary>
	Public Shared Function GetRandomBuffer(ByVal BufLen As Integer) As Byte()
		Dim bRandBuffer(BufLen - 1) As Byte
		For n As Integer = 0 To bRandBuffer.Length - 1
			bRandBuffer(n) = SHA.GetRandomValue(0, 255)
		Next n
		Return bRandBuffer
	End Function

	''' <summary>
	''' Date.MinValue and Date.MaxValue give fixed Italian words for never and always. Otherwise the
	''' distance in whole days from today selects an Italian word for today, yesterday, the day
	''' before yesterday, tomorrow or the day after tomorrow. Any other date uses Format.
	''' </summary>
	Public Shared Function DateFormat(ByVal D As Date, Optional ByVal Format As String = "dd/MM/yyyy") As String
		Dim n As Double

		If D = Date.MinValue Then
			Return "Mai"
		ElseIf D = Date.MaxValue Then
			Return "Sempre"
		Else
			' Both sides are reduced to dates, so the time of day never matters: yesterday at
			' 23:59 still gives 1.
			n = (Now.Date).Subtract(D.Date).TotalDays

			If n = 1 Then
				Return "Ieri"
			ElseIf n = 0 Then
				Return "Oggi"
			ElseIf n = 2 Then
				Return "L'altroieri"
			ElseIf n = -1 Then
				Return "Domani"
			ElseIf n = -2 Then
				Return "Dopodomani"
			Else
				Return D.ToString(Format)
			End If

		End If
	End Function

	'''<summary>get the user friendly exception message.</summary>
	Public Shared Function GetExceptionMessage(ByVal Ex As System.Exception) As String
		' The innermost exception is used, so a wrapper's own message is not shown. A non-Nothing
		' text from PWCallBack.Instance takes priority. Otherwise a SqlException gives its first
		' error's message and other exceptions give their Message.
		Ex = GetInnerException(Ex)
		Dim CBMessage As String = PWCallBack.Instance.CallGetExceptionMessage(Ex)

		If CBMessage IsNot Nothing Then
			'L'utente personalizza Exception message
			Return CBMessage

		Else
			'Nessuna personalizzazione: messaggio standard
			If Ex.GetType Is GetType(SqlClient.SqlException) Then
				Return DirectCast(Ex, SqlClient.SqlException).Errors(0).Message
			Else
				Return Ex.Message
			End If

		End If
	End Function

	''' <summary>
	''' Compares the lengths first, then the elements in enumeration order using Equals on each
	''' element of the first array. Boxed values of different types, such as Integer 1 and Long 1,
	''' count as different.
	''' </summary>
	Public Shared Function ArrayCompare(ByRef Array1 As Array, ByRef Array2 As Array) As Boolean
		If Array1.Length <> Array2.Length Then Return False
		Dim al1 As New ArrayList(Array1)
		Dim al2 As New ArrayList(Array2)
		For n As Integer = 0 To al1.Count - 1
			If Not al1(n).Equals(al2(n)) Then Return False
		Next
		Return True
	End Function

	''' <summary>
	''' Elabora l'input in funzione delle impostazioni locali del SO
	''' </summary>
	Private Shared Function CorrectDecimalStr(ByVal Text As String) As String
		' Normalises a number typed with either separator to the current culture's decimal
		' separator. If the culture separator is present, the other character is taken as grouping
		' and removed. Otherwise a single other character becomes the separator, and several are
		' removed as grouping. With ",": "1.234,5" gives "1234,5", "3.5" gives "3,5", and
		' "1.234.567" gives "1234567".
		Dim CorrectDec As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
		Dim FakeDec As String = CStr(IIf(CorrectDec = ",", ".", ","))

		If Text Is Nothing Then
			Return ""

		Else
			If SHA.SubStringCount(Text, CorrectDec) > 0 Then
				If SubStringCount(Text, FakeDec) > 0 Then Text = Text.Replace(FakeDec, "")
			Else
				Dim c As Integer = SHA.SubStringCount(Text, FakeDec)
				If c = 1 Then
					Text = Text.Replace(FakeDec, CorrectDec)
				ElseIf c > 1 Then
					Text = Text.Replace(FakeDec, "")
				Else
					'Non tocco
				End If
			End If
			Return Text
		End If
	End Function

	'http://msdn.microsoft.com/it-it/library/j6k5yl9c.aspx
	''' <summary>
	''' Check nullable status.
	''' </summary>
	''' <param name="NullValue">Value to return if Nullable value is Nothing</param>
	''' <param name="Format">Format specifier (optional)</param>
	Public Shared Function NullableIsNull(Of T As Structure)(ByVal Value As T?, ByVal NullValue As String, Optional ByVal Format As String = Nothing) As String
		' Format becomes a composite item, so "F2" gives "{0:F2}"; without it the value's own
		' ToString is used.
		If Value.HasValue Then
			If Format IsNot Nothing Then
				Return String.Format("{0:" & Format & "}", Value)
			Else
				Return Value.ToString
			End If
		Else
			Return NullValue
		End If
	End Function

	''' <summary>
	''' Sets the form and each of its direct children. Deeper controls keep their own Enabled flag
	''' and follow their parent.
	''' </summary>
	Public Shared Property FormEnabled(ByVal Form As Form) As Boolean
		Get
			Return Form.Enabled
		End Get
		Set(ByVal value As Boolean)
			Form.Enabled = value
			For Each c As Control In Form.Controls
				c.Enabled = value
			Next
		End Set
	End Property

	''' <summary>
	''' The getter reports the first child's visibility, or True for an empty form. The setter shows
	''' or hides every direct child but not the form itself.
	''' </summary>
	Public Shared Property FormContentVisible(ByVal Form As Form) As Boolean
		Get
			If Form.Controls.Count > 0 Then
				Return Form.Controls(0).Visible
			Else
				Return True
			End If
		End Get
		Set(ByVal value As Boolean)
			For Each c As Control In Form.Controls
				c.Visible = value
			Next
		End Set
	End Property

	''' <summary>
	''' Same as FormContentVisible, for any container.
	''' </summary>
	Public Shared Property ContainerContentVisible(ByVal Container As Control) As Boolean
		Get
			If Container.Controls.Count > 0 Then
				Return Container.Controls(0).Visible
			Else
				Return True
			End If
		End Get
		Set(ByVal value As Boolean)
			For Each c As Control In Container.Controls
				c.Visible = value
			Next
		End Set
	End Property

	''' <summary>
	''' Returns ValueIfNullOrEmpty for Nothing or an empty string; whitespace counts as content.
	''' </summary>
	Public Shared Function IsNullOrEmpty(ByVal Value As String, ByVal ValueIfNullOrEmpty As String) As String
		If Value Is Nothing OrElse CObj(Value) Is DBNull.Value OrElse Value = "" Then
			Return ValueIfNullOrEmpty
		Else
			Return Value
		End If
	End Function

	''' <summary>
	''' Depth-first search: each child is tested, then its own children before the next sibling, and
	''' the first control whose Focused is True is returned.
	''' </summary>
	Private Shared Function GetFocusedcontrol(ByVal Container As Control) As Control
		For Each c As Control In Container.Controls
			If c.Focused Then Return c
			If c.Controls.Count > 0 Then
				Dim FocusedChild As Control = GetFocusedcontrol(c)
				If FocusedChild IsNot Nothing Then Return FocusedChild
			End If
		Next
		Return Nothing
	End Function

	''' <summary>
	''' Direct children are checked before any nested search, so a focused top-level control is
	''' found without descending. Form arguments bind to this overload, and other containers to the
	''' private one.
	''' </summary>
	Public Shared Function GetFocusedcontrol(ByVal Form As Form) As Control
		For Each c As Control In Form.Controls
			If c.Focused Then Return c
		Next
		For Each c As Control In Form.Controls
			If c.Controls.Count > 0 Then
				Dim FocusedChild As Control = GetFocusedcontrol(c)
				If FocusedChild IsNot Nothing Then Return FocusedChild
			End If
		Next
		Return Nothing
	End Function

	Public Shared Function BooleanToString(ByVal BooleanValue As Boolean) As String
		Return CStr(IIf(BooleanValue, "True", "False"))
	End Function

	''' <summary>
	''' True for exactly the tokens ConvertToBoolean understands, after trimming and upper-casing.
	''' </summary>
	Public Shared Function IsBoolean(ByVal Value As String) As Boolean
		Try
			If Value Is Nothing Then Return False
			Value = Value.Trim.ToUpper
			Select Case Value
				Case "0", "OFF", "NO", "FALSE", "FALSO", "-1", "1", "ON", "YES", "TRUE", "SI", "VERO" : Return True
				Case Else : Return False
			End Select
		Catch
			Return False
		End Try
	End Function

	''' <summary>
	''' Follows InnerException to the end of the chain and returns the deepest exception, or ex
	''' itself when it has none.
	''' </summary>
	Public Shared Function GetInnerException(ByVal ex As System.Exception) As System.Exception
		If ex.InnerException Is Nothing Then
			Return ex
		Else
			Return GetInnerException(ex.InnerException)
		End If
	End Function

	''' <summary>
	''' Breaks text into rows of at most RowLen characters. It prefers to cut before a space or an
	''' opening bracket, or after punctuation such as "-", "," or "/", scanning back from RowLen.
	''' Without such a point the row is cut hard at RowLen. Rows are right-trimmed, the remainder is
	''' left-trimmed, and a blank last row is dropped.
	''' </summary>
	Public Shared Function StringWordWrap(ByVal Str As String, ByVal RowLen As Integer) As String()
		Dim Rows As New List(Of String)
		Dim CutPos As Integer = 0
		Dim BreakAfterChars As String = "-_,;.:/\)]}'^+*"
		Dim BreakBeforeChars As String = " ([{"
		Do While Str.Length > 0
			CutPos = RowLen
			If CutPos < Str.Length Then
				Do While CutPos > 0
					' CutPos is where the next row starts. It is valid when the character there
					' breaks before or the one before it breaks after. Example: "hello world foo"
					' with RowLen 8 gives "hello", "world" and "foo".
					If BreakBeforeChars.IndexOf(Str.Chars(CutPos)) >= 0 OrElse BreakAfterChars.IndexOf(Str.Chars(CutPos - 1)) >= 0 Then Exit Do
					CutPos -= 1
				Loop
				If CutPos <= 0 Then CutPos = RowLen
				Rows.Add(Str.Substring(0, CutPos).TrimEnd)
				Str = Str.Substring(CutPos).TrimStart
			Else
				Dim LastRow As String = Str.Trim
				If LastRow = "" Then Exit Do
				Rows.Add(LastRow)
				Exit Do
			End If
		Loop
		Return Rows.ToArray
	End Function

	''' <summary>
	''' Splits on Separator except inside parameter regions running from ParamStartStr to
	''' ParamEndStr, which are kept whole. Example: "a,{b,c},d" with ",", "{" and "}" gives "a",
	''' "{b,c}" and "d". An unclosed region ends splitting, so the rest becomes the last part. An
	''' empty input gives an empty array.
	''' </summary>
	Public Shared Function SplitParametricString(ByVal Str As String, ByVal Separator As String, ByVal ParamStartStr As String, ByVal ParamEndStr As String) As String()
		Dim Parts As New List(Of String)
		Dim StartPos As Integer = 0
		Dim SearchPos As Integer = 0
		Dim FoundPos As Integer = 0
		Dim ParamPos As Integer
		Dim InParam As Boolean = False
		If Str = "" Then
			Return New String() {}
		Else
			Do
				If Not InParam Then
					FoundPos = Str.IndexOf(Separator, SearchPos)
					ParamPos = Str.IndexOf(ParamStartStr, SearchPos)
					If FoundPos > -1 Then
						' Whichever comes first wins. A separator before the next parameter start
						' closes a part; a parameter start first switches to InParam, where
						' separators are ignored until the end marker.
						If ParamPos = -1 OrElse FoundPos < ParamPos Then
							Parts.Add(Str.Substring(StartPos, FoundPos - StartPos))
							SearchPos = FoundPos + Separator.Length
							StartPos = SearchPos
						ElseIf ParamPos > -1 AndAlso ParamPos < FoundPos Then
							InParam = True
							SearchPos = ParamPos + ParamStartStr.Length
						End If
					Else
						Exit Do
					End If
				Else
					FoundPos = Str.IndexOf(ParamEndStr, SearchPos)
					If FoundPos > -1 Then
						InParam = False
						SearchPos = FoundPos + ParamEndStr.Length
					Else
						Exit Do
					End If
				End If
			Loop
			' The text after the last separator always forms a final part, possibly empty, so "a,"
			' gives "a" and "".
			Parts.Add(Str.Substring(StartPos))
			Return Parts.ToArray
		End If
	End Function

	''' <summary>
	''' Describes the distance between DateTime and now in a single unit, in Italian when the
	''' current culture's language is Italian and in English otherwise. LargerUnit caps the unit,
	''' and SmallerUnit is the smallest one used, even for a zero count. Past counts are floored, so
	''' 90 minutes ago gives "1 hour ago". Future counts are the absolute ceiling, so 1.5 hours
	''' ahead gives "in 1 hour".
	''' </summary>
	Public Shared Function FormatDateTimeAgo(ByVal DateTime As DateTime, _
	Optional ByVal SmallerUnit As TimeSpanPart = TimeSpanPart.Auto, _
	Optional ByVal LargerUnit As TimeSpanPart = TimeSpanPart.Auto) As String
		Dim diff As TimeSpan = Now.Subtract(DateTime)
		Dim lang As String = Threading.Thread.CurrentThread.CurrentCulture.TwoLetterISOLanguageName.ToUpper

		' Smaller units have larger enum values. Auto (0) as SmallerUnit skips this check.
		If LargerUnit > SmallerUnit AndAlso SmallerUnit <> 0 Then
			Throw New ArgumentException("SmallerUnit deve rappresentare una unità uguale o più piccola di LargerUnit!")
		End If

		If diff.TotalMilliseconds >= 0 Then
			If (LargerUnit <= TimeSpanPart.Days AndAlso diff.TotalDays >= 1) OrElse SmallerUnit = TimeSpanPart.Days Then
				Return If(lang = "IT", String.Format("{0} giorn{1} fa", Math.Floor(diff.TotalDays), If(Math.Floor(diff.TotalDays) = 1, "o", "i")), _
				String.Format("{0} day{1} ago", Math.Floor(diff.TotalDays), If(Math.Floor(diff.TotalDays) = 1, "", "s")))
			ElseIf (LargerUnit <= TimeSpanPart.Hours AndAlso diff.TotalHours >= 1) OrElse SmallerUnit = TimeSpanPart.Hours Then
				Return If(lang = "IT", String.Format("{0} or{1} fa", Math.Floor(diff.TotalHours), If(Math.Floor(diff.TotalHours) = 1, "a", "e")), _
			   String.Format("{0} hour{1} ago", Math.Floor(diff.TotalHours), If(Math.Floor(diff.TotalHours) = 1, "", "s")))
			ElseIf (LargerUnit <= TimeSpanPart.Minutes AndAlso diff.TotalMinutes >= 1) OrElse SmallerUnit = TimeSpanPart.Minutes Then
				Return If(lang = "IT", String.Format("{0} minut{1} fa", Math.Floor(diff.TotalMinutes), If(Math.Floor(diff.TotalMinutes) = 1, "o", "i")), _
			   String.Format("{0} minute{1} ago", Math.Floor(diff.TotalMinutes), If(Math.Floor(diff.TotalMinutes) = 1, "", "s")))
			ElseIf (LargerUnit <= TimeSpanPart.Seconds AndAlso diff.TotalSeconds >= 1) OrElse (SmallerUnit = TimeSpanPart.Seconds OrElse SmallerUnit = 0) Then
				Return If(lang = "IT", String.Format("{0} second{1} fa", Math.Floor(diff.TotalSeconds), If(Math.Floor(diff.TotalSeconds) = 1, "o", "i")), _
			   String.Format("{0} second{1} ago", Math.Floor(diff.TotalSeconds), If(Math.Floor(diff.TotalSeconds) = 1, "", "s")))
			ElseIf diff.TotalMilliseconds >= 1 Then
				Return If(lang = "IT", String.Format("{0} millisecond{1} fa", Math.Floor(diff.TotalMilliseconds), If(Math.Floor(diff.TotalMilliseconds) = 1, "o", "i")), _
			   String.Format("{0} millisecond{1} ago", Math.Floor(diff.TotalMilliseconds), If(Math.Floor(diff.TotalMilliseconds) = 1, "", "s")))
			ElseIf diff.TotalMilliseconds = 0 Then
				Return If(lang = "IT", "in questo istante", "in this moment")
			Else
				Return DateTime.ToString()
			End If

		Else
			' DateTime nel futuro
			If (LargerUnit <= TimeSpanPart.Days AndAlso diff.TotalDays <= -1) OrElse SmallerUnit = TimeSpanPart.Days Then
				' The ceiling of a negative total moves toward zero, and Abs then gives the count:
				' -1.5 days gives 1.
				Return If(lang = "IT", String.Format("tra {0} giorn{1}", Math.Abs(Math.Ceiling(diff.TotalDays)), If(Math.Abs(Math.Ceiling(diff.TotalDays)) = 1, "o", "i")), _
			   String.Format("in {0} day{1}", Math.Abs(Math.Ceiling(diff.TotalDays)), If(Math.Abs(Math.Ceiling(diff.TotalDays)) = 1, "", "s")))
			ElseIf (LargerUnit <= TimeSpanPart.Hours AndAlso diff.TotalHours <= -1) OrElse SmallerUnit = TimeSpanPart.Hours Then
				Return If(lang = "IT", String.Format("tra {0} or{1}", Math.Abs(Math.Ceiling(diff.TotalHours)), If(Math.Abs(Math.Ceiling(diff.TotalHours)) = 1, "a", "e")), _
			   String.Format("in {0} hour{1}", Math.Abs(Math.Ceiling(diff.TotalHours)), If(Math.Abs(Math.Ceiling(diff.TotalHours)) = 1, "", "s")))
			ElseIf (LargerUnit <= TimeSpanPart.Minutes AndAlso diff.TotalMinutes <= -1) OrElse SmallerUnit = TimeSpanPart.Minutes Then
				Return If(lang = "IT", String.Format("tra {0} minut{1}", Math.Abs(Math.Ceiling(diff.TotalMinutes)), If(Math.Abs(Math.Ceiling(diff.TotalMinutes)) = 1, "o", "i")), _
			   String.Format("in {0} minute{1}", Math.Abs(Math.Ceiling(diff.TotalMinutes)), If(Math.Abs(Math.Ceiling(diff.TotalMinutes)) = 1, "", "s")))
			ElseIf (LargerUnit <= TimeSpanPart.Seconds AndAlso diff.TotalSeconds <= -1) OrElse (SmallerUnit = TimeSpanPart.Seconds OrElse SmallerUnit = 0) Then
				Return If(lang = "IT", String.Format("tra {0} second{1}", Math.Abs(Math.Ceiling(diff.TotalSeconds)), If(Math.Abs(Math.Ceiling(diff.TotalSeconds)) = 1, "o", "i")), _
			   String.Format("in {0} second{1}", Math.Abs(Math.Ceiling(diff.TotalSeconds)), If(Math.Abs(Math.Ceiling(diff.TotalSeconds)) = 1, "", "s")))
			ElseIf diff.TotalMilliseconds <= 1 Then
				Return If(lang = "IT", String.Format("tra {0} millisecond{1}", Math.Abs(Math.Ceiling(diff.TotalMilliseconds)), If(Math.Abs(Math.Ceiling(diff.TotalMilliseconds)) = 1, "o", "i")), _
			   String.Format("in {0} millisecond{1}", Math.Abs(Math.Ceiling(diff.TotalMilliseconds)), If(Math.Abs(Math.Ceiling(diff.TotalMilliseconds)) = 1, "", "s")))
			Else
				Return DateTime.ToString()
			End If
		End If
	End Function

	Public Enum DataConnectionType As Byte
		SQLServer = 0 : OLEDB = 1 : ODBC = 2 : Unknown = 3 : Oracle = 4
	End Enum

	''' <summary>
	''' Creates the folder part of Filename along with any missing parents, and leaves an existing
	''' folder as it is. The file itself is not created.
	''' </summary>
	Public Shared Sub EnsurePathExists(ByVal Filename As String)
		IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(Filename))
	End Sub

	''' <summary>
	''' The values double as the second index of TimeSpanFormatSymbols. The aliases share numbers,
	''' so HH_MM uses the Symbolic column and Short and Abbreviation use the ShortITA one.
	''' </summary>
	Public Enum TimeSpanSymbols As Byte
		Symbolic = 0 : ShortITA = 1 : ShortENG = 2 : WordITA = 3 : WordENG = 4
		HH_MM = Symbolic : [Short] = ShortITA : Abbreviation = ShortITA
	End Enum
	''' <summary>
	''' Order matters: larger units have smaller values, so TimeSpanFormat loops LargerUnit To
	''' SmallerUnit and FormatDateTimeAgo compares units with &lt;=. The values also index the third
	''' dimension of TimeSpanFormatSymbols.
	''' </summary>
	Public Enum TimeSpanPart As Byte
		Auto = 0 : Days = 1 : Hours = 2 : Minutes = 3 : Seconds = 4 : Milliseconds = 5
		None = Auto
	End Enum
	''' <summary>
	''' Indexed as (plural, Symbols, unit), where the first index is 0 for a count of exactly 1 and
	''' 1 otherwise. Entry 0 of each unit row pairs with Auto and is never selected by
	''' TimeSpanFormat. Symbolic entries are separators placed after the number, while the word and
	''' short styles carry spaces on both sides.
	''' </summary>
	Private Shared TimeSpanFormatSymbols(,,) As String = { _
	  {{"A", ".", ":", ":", ".", ""}, {"A", " g ", " ora ", " min ", " sec ", " ms"}, {"A", " day ", " H ", " min ", " sec ", " ms"}, {"A", " giorno ", " ora ", " minuto ", " secondo ", " millisecondo"}, {"A", " day ", " hour ", " minute ", " second ", " millisecond"}}, _
	  {{"A", ".", ":", ":", ".", ""}, {"A", " gg ", " ore ", " min ", " sec ", " ms"}, {"A", " days ", " H ", " min ", " sec ", " ms"}, {"A", " giorni ", " ore ", " minuti ", " secondi ", " millisecondi"}, {"A", " days ", " hours ", " minutes ", " seconds ", " milliseconds"}}}

End Class
