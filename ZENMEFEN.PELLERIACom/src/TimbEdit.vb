' Handles edits and deletions of clock-in records: tracking them, saving them and storing them in
' a fixed-length binary archive. TimbEditInfo holds one edit and uses RecordState to track whether
' it must be inserted, updated or deleted; setters mark it changed, and SaveToDB or WriteToDB push
' it through DB. TimbEditResultInfo pairs an original TimbInfo with its optional edit and answers
' which time, user and key apply. In the archive each pair is an original slot followed by an edit
' slot, both of fixed size, with filler records for missing halves so reading stays aligned. On
' restore the original is written first so the edit can point at its new ID.
Imports System.IO

''' <summary>Contiene le informazioni sulle timbrature modificate/cancellate</summary>
Public Class TimbEditInfo
	''' <summary>
	''' New edits start as ToInsert, while records read from the database or the archive start as
	''' Unchanged; SaveToDB acts on this value.
	''' </summary>
	Public RecordState As TimbEditRecordStateEnum

#Region "Costruttori"

	Public Sub New()
		pID = 0
	End Sub

	''' <summary>
	''' Copies the original record's ID, time, user and function key, and stamps the edit time with
	''' the current time.
	''' </summary>
	Public Sub New(ByVal OriginalTimb As TimbInfo, ByVal Operation As TimbEditOperation)
		pID = 0
		pOperation = Operation
		pOriginalID = OriginalTimb.ID
		pDateTime = OriginalTimb.DateTime
		pUserID = OriginalTimb.UserID
		pFunctionKey = OriginalTimb.FunctionKey
		pEditDateTime = Now
		RecordState = TimbEditRecordStateEnum.ToInsert
	End Sub

	Public Sub New(ByVal OriginalTimb As TimbInfo, ByVal Operation As TimbEditOperation, ByVal [DateTime] As Date)
		pID = 0
		pOperation = Operation
		pOriginalID = OriginalTimb.ID
		' Seconds and fractions are dropped, so 08:03:45.7 becomes 08:03:00, the same truncation
		' SetDateTime applies.
		pDateTime = New Date([DateTime].Year, [DateTime].Month, [DateTime].Day, [DateTime].Hour, [DateTime].Minute, 0)
		pUserID = OriginalTimb.UserID
		pFunctionKey = OriginalTimb.FunctionKey
		pEditDateTime = Now
		RecordState = TimbEditRecordStateEnum.ToInsert
	End Sub

	''' <summary>
	''' Takes every value directly, including the terminal ID, which the other constructors leave at
	''' 0.
	''' </summary>
	Public Sub New(ByVal Operation As TimbEditOperation, _
	               ByVal OriginalID As Integer, _
	               ByVal [DateTime] As Date, _
	               ByVal UserID As Integer, _
	               ByVal FunctionKey As Integer, _
	               ByVal EditDateTime As Date, _
	               ByVal TermID As Integer)
		pID = 0
		pOperation = Operation
		pOriginalID = OriginalID
		pDateTime = [DateTime]
		pUserID = UserID
		pFunctionKey = FunctionKey
		pEditDateTime = EditDateTime
		pTermID = TermID
		RecordState = TimbEditRecordStateEnum.ToInsert
	End Sub
#End Region

	''' <summary>
	''' Only an Unchanged record moves to ToUpdate; a pending ToInsert or ToDelete keeps its state,
	''' so a record not yet inserted is still inserted rather than updated under ID 0.
	''' </summary>
	Private Sub OnDataChanged()
		If RecordState = TimbEditRecordStateEnum.Unchanged Then RecordState = TimbEditRecordStateEnum.ToUpdate
		pEditDateTime = Now
	End Sub

	Public Sub SaveToDB()
		Select Case RecordState
			' The insert returns the new row ID, which is kept so later updates and deletes
			' address that row.
			Case TimbEditRecordStateEnum.ToInsert : pID = DB.InsertTimbEdit(pOriginalID, pOperation, pDateTime, pUserID, pFunctionKey, pEditDateTime, pTermID)
			Case TimbEditRecordStateEnum.ToUpdate : DB.EditTimbEdit(pID, pOriginalID, pOperation, pDateTime, pUserID, pFunctionKey, pEditDateTime, pTermID)
			Case TimbEditRecordStateEnum.ToDelete : DB.DeleteTimbEdit(pID)
		End Select
		' After any branch, including the Unchanged case that does nothing, the record counts as
		' matching the database.
		RecordState = TimbEditRecordStateEnum.Unchanged
	End Sub

	Public Property ID() As Integer
		Get
			Return pID
		End Get
		Set(ByVal Value As Integer)
			' Setting the ID marks the record Unchanged, treating it as a row that already exists.
			pID = Value
			RecordState = TimbEditRecordStateEnum.Unchanged
		End Set
	End Property
	Private pID As Integer

	Public Property Operation() As TimbEditOperation
		Get
			Return pOperation
		End Get
		Set(ByVal Value As TimbEditOperation)
			pOperation = Value
			OnDataChanged()
		End Set
	End Property
	Private pOperation As TimbEditOperation

	Public Property OriginalID() As Integer
		Get
			Return pOriginalID
		End Get
		Set(ByVal Value As Integer)
			pOriginalID = Value
			OnDataChanged()
		End Set
	End Property
	Private pOriginalID As Integer

	''' <summary>
	''' Unlike the OriginalID property, this leaves RecordState and the edit time untouched;
	''' TimbEditResultInfo.WriteToDB uses it to relink an edit to a freshly inserted original.
	''' </summary>
	Friend Sub SetOriginalID(ByVal OriginalID As Integer)
		pOriginalID = OriginalID
	End Sub

	Public Property [DateTime]() As Date
		Get
			Return pDateTime
		End Get
		Set(ByVal Value As Date)
			pDateTime = Value
			OnDataChanged()
		End Set
	End Property
	Private pDateTime As Date

	Public Property UserID() As Integer
		Get
			Return pUserID
		End Get
		Set(ByVal Value As Integer)
			pUserID = Value
			OnDataChanged()
		End Set
	End Property
	Private pUserID As Integer

	Public Property FunctionKey() As Integer
		Get
			Return pFunctionKey
		End Get
		Set(ByVal Value As Integer)
			pFunctionKey = Value
			OnDataChanged()
		End Set
	End Property
	Private pFunctionKey As Integer

	Public Property EditDateTime() As Date
		Get
			Return pEditDateTime
		End Get
		Set(ByVal Value As Date)
			' OnDataChanged stamps the edit time with Now, so it runs first and the given value
			' then replaces that stamp.
			OnDataChanged()
			pEditDateTime = Value
		End Set
	End Property
	Private pEditDateTime As Date


	Public Property TermID() As Integer
		Get
			Return pTermID
		End Get
		Set(ByVal Value As Integer)
			pTermID = Value
			OnDataChanged()
		End Set
	End Property
	Private pTermID As Integer

	''' <summary>
	''' Only Change and Delete have a stored letter, and any other value throws;
	''' TimbEditOperationFromDB is the inverse.
	''' </summary>
	Public Shared Function TimbEditOperationToDB(ByVal Operation As TimbEditOperation) As String
		Select Case Operation
			Case TimbEditOperation.Change : Return "C"
			Case TimbEditOperation.Delete : Return "D"
			Case Else : Throw New ArgumentException("Operation = " & Operation.ToString & " not known")
		End Select
	End Function

	Public Shared Function TimbEditOperationFromDB(ByVal DBValue As String) As TimbEditOperation
		If DBValue Is Nothing Then Throw New ApplicationException("TimbEditOperation from DB Value NULL not allowed")

		' The value is trimmed and upper-cased, so " d" reads as Delete.
		Select Case DBValue.Trim.ToUpper
			Case "C" : Return TimbEditOperation.Change
			Case "D" : Return TimbEditOperation.Delete
			Case Else : Throw New ArgumentException("TimbEditOperation from DB value """ & If(DBValue, "<NULL>") & """ not known")
		End Select
	End Function

	Public Shared Function FromDataRow(ByVal DR As DataRow) As TimbEditInfo
		' pID is set in the initializer and the other private fields in the With block, which
		' bypasses the setters so the record is not marked as changed.
		Dim Temp As New TimbEditInfo() With {.pID = CInt(DR.Item("ID")) _
		                                     }
		With Temp
			' A NULL Operation is passed on as Nothing and so raises the ApplicationException in
			' TimbEditOperationFromDB.
			.pOperation = TimbEditOperationFromDB(If(Not DR.IsNull("Operation"), DR.Item("Operation"), Nothing))
			' The nullable columns OriginalID, FunctionKey and Device become 0 when NULL.
			.pOriginalID = CInt(If(DR.IsNull("OriginalID"), 0, DR.Item("OriginalID")))
			.pDateTime = CDate(DR.Item("DateTime"))
			.pUserID = CInt(DR.Item("User"))
			.pFunctionKey = CInt(If(DR.IsNull("FunctionKey"), 0, DR.Item("FunctionKey")))
			.pEditDateTime = CDate(DR.Item("EditDateTime"))
			.pTermID = CInt(If(DR.IsNull("Device"), 0, DR.Item("Device")))
			.RecordState = TimbEditRecordStateEnum.Unchanged
		End With
		Return Temp
	End Function

	''' <summary>
	''' Chooses insert or update from the ID alone and ignores RecordState: an ID of 0 means the row
	''' was never saved.
	''' </summary>
	Public Sub WriteToDB()
		If pID = 0 Then
			pID = DB.InsertTimbEdit(pOriginalID, pOperation, pDateTime, pUserID, pFunctionKey, pEditDateTime, pTermID)
		Else
			DB.EditTimbEdit(pID, pOriginalID, pOperation, pDateTime, pUserID, pFunctionKey, pEditDateTime, pTermID)
		End If
		RecordState = TimbEditRecordStateEnum.Unchanged
	End Sub

	''' <summary>
	''' A record that was never saved (ID 0) has nothing to delete, and its state is left as it is.
	''' </summary>
	Public Sub DeleteFromDB()
		If pID = 0 Then
			' Timbratura non ancora salvata
		Else
			DB.DeleteTimbEdit(pID)
			RecordState = TimbEditRecordStateEnum.Unchanged
		End If
	End Sub

#Region "ReadOnly"

	''' <summary>
	''' The first byte of each archive slot tells a data record from a filler record.
	''' </summary>
	Public Const HeaderData As Byte = Asc("`")
	Public Const HeaderEmpty As Byte = Asc("a")
	''' <summary>
	''' Byte length of one edit slot, indexed by the ArchiveFormat value. 26 is 1 header + 1
	''' operation + 8 date ticks + 4 user + 4 key + 8 edit-time ticks, and 30 adds the 4-byte
	''' terminal ID.
	''' </summary>
	Public Shared RecordLen() = {0, 26, 30}

	Public Shared Function FromBinaryReader(ByVal BR As BinaryReader, ByVal ArchiveVersion As ArchiveFormat) As TimbEditInfo
		Dim Temp As New TimbEditInfo

		With Temp
			Select Case BR.ReadByte
				Case HeaderData
					' The operation is stored as one ASCII letter and decoded with the same rules
					' as the database column.
					.pOperation = TimbEditOperationFromDB(Chr(BR.ReadByte))
					' Dates are stored as tick counts, so the value round-trips exactly, but the
					' DateTime Kind is not kept.
					.pDateTime = New Date(BR.ReadInt64)
					.pUserID = BR.ReadInt32
					.pFunctionKey = BR.ReadInt32
					.pEditDateTime = New Date(BR.ReadInt64)
					' TermID exists only in OrigAndEditTimbsWithTermID archives. Older records leave it
					' at 0.
					If ArchiveVersion >= ArchiveFormat.OrigAndEditTimbsWithTermID Then .pTermID = BR.ReadInt32
					.RecordState = TimbEditRecordStateEnum.Unchanged

					Return Temp

				Case HeaderEmpty
					' The header byte has already been read, so the rest of the slot is skipped to
					' leave the reader at the next record.
					BR.ReadBytes(RecordLen(ArchiveVersion) - 1)
					Return Nothing

				Case Else
					' Any other first byte means the reader is not on a record boundary.
					Throw New System.ApplicationException("Archivio corrotto! Il record non inizia con il carattere previsto")
			End Select
		End With
	End Function

	''' <summary>
	''' Writes fields in the order FromBinaryReader reads them. ID and OriginalID are not stored, so
	''' a restored edit has ID 0 and is relinked through SetOriginalID.
	''' </summary>
	Public Sub WriteToFile(ByVal BW As BinaryWriter, ByVal ArchiveVersion As ArchiveFormat)
		BW.Write(HeaderData)
		BW.Write(CByte(Asc(TimbEditOperationToDB(pOperation))))
		BW.Write(([DateTime].Ticks))
		BW.Write(UserID)
		BW.Write(FunctionKey)
		BW.Write(EditDateTime.Ticks)
		If ArchiveVersion >= ArchiveFormat.OrigAndEditTimbsWithTermID Then BW.Write(pTermID)
	End Sub

	Public Shared Sub WriteFillerToFile(ByVal BW As BinaryWriter, ByVal ArchiveVersion As ArchiveFormat)
		' An upper bound of RecordLen - 1 gives exactly RecordLen bytes, all zero after the header
		' byte.
		Dim Buff(RecordLen(ArchiveVersion) - 1) As Byte
		Buff(0) = HeaderEmpty
		BW.Write(Buff)
	End Sub
#End Region
End Class

''' <summary>
''' Edits are keyed by ID, and KeyedCollection throws on a duplicate key, so two unsaved edits that
''' both have ID 0 cannot be held together.
''' </summary>
Public Class TimbEditInfoList
	Inherits System.Collections.ObjectModel.KeyedCollection(Of Integer, TimbEditInfo)

	Public Shared Function FromDB(ByVal UserID As Integer, ByVal StartDate As Date, ByVal EndDate As Date, Optional ByVal TermID As Integer = 0) As TimbEditInfoList
		Return DB.GetUserTimbEdits(UserID, StartDate, EndDate, TermID)
	End Function

	Public Shared Function FromDB(ByVal StartDate As Date, ByVal EndDate As Date, Optional ByVal TermID As Integer = 0) As TimbEditInfoList
		Return DB.GetUserTimbEdits(StartDate, EndDate, TermID)
	End Function

	''' <summary>
	''' Each row becomes an Unchanged edit keyed by its ID.
	''' </summary>
	Public Shared Function FromDataTable(ByVal DT As DataTable) As TimbEditInfoList
		Dim List As New TimbEditInfoList
		For Each DR As DataRow In DT.Rows
			List.Add(TimbEditInfo.FromDataRow(DR))
		Next
		Return List
	End Function

	Protected Overrides Function GetKeyForItem(ByVal item As TimbEditInfo) As Integer
		Return item.ID
	End Function
End Class

''' <summary>
''' Holds only an original, only an edit, or both; the properties prefer the edit's values where one
''' exists.
''' </summary>
Public Class TimbEditResultInfo
	''' <summary>Timbratura originale</summary>
	Public OrigTimb As TimbInfo
	Public EditTimb As TimbEditInfo
	''' <summary>
	''' Date.MinValue means no rounded time is set; IsArrot and ResultDateTime test against it.
	''' </summary>
	Private pArrotDateTime As Date = Date.MinValue
	Private pTag As String = Nothing

	Public Sub New(ByVal OrigTimb As TimbInfo)
		Me.OrigTimb = OrigTimb
	End Sub

	Public Sub New(ByVal EditTimb As TimbEditInfo)
		Me.EditTimb = EditTimb
	End Sub

	Public Property Tag() As String
		Get
			Return pTag
		End Get
		Set(ByVal Value As String)
			pTag = Value
		End Set
	End Property

	Public Sub SetDateTime(ByVal NewDateTime As Date)
		' Example: 08:03:45 becomes 08:03:00, and its date must equal the date of the current
		' result time, with the rounded time included.
		NewDateTime = New Date(NewDateTime.Year, NewDateTime.Month, NewDateTime.Day, NewDateTime.Hour, NewDateTime.Minute, 0)
		If Me.ResultDateTime(False).Date <> NewDateTime.Date Then Throw New ArgumentOutOfRangeException("NewDateTime", "Il nuovo orario della timbratura non può avere data diversa!")

		' Without an edit, a Change edit is created from the original; an existing edit, even a
		' Delete, only gets the new time.
		If EditTimb Is Nothing Then
			If OrigTimb Is Nothing Then
				Throw New ApplicationException("Non è possibile chiamare SetDateTime se non c'è nè un record di modifica timbratura nè una timbratura originale!")
			Else
				EditTimb = New TimbEditInfo(OrigTimb, TimbEditOperation.Change, NewDateTime)
			End If
		Else
			EditTimb.DateTime = NewDateTime
		End If
	End Sub

	Public ReadOnly Property [DateTime]() As Date
		Get
			' The edit's time wins over the original's; unlike ResultDateTime, the rounded time is
			' not considered.
			Return If(EditTimb Is Nothing, OrigTimb.DateTime, EditTimb.DateTime)
		End Get
	End Property

	Public ReadOnly Property IsOriginal() As Boolean
		Get
			Return EditTimb Is Nothing
		End Get
	End Property

	Public ReadOnly Property IsDeleted() As Boolean
		Get
			Return EditTimb IsNot Nothing AndAlso EditTimb.Operation = TimbEditOperation.Delete
		End Get
	End Property

	Public ReadOnly Property IsArrot() As Boolean
		Get
			Return pArrotDateTime > Date.MinValue
		End Get
	End Property

	Public Property ArrotDateTime() As Date
		Get
			Return pArrotDateTime
		End Get
		Set(ByVal Value As Date)
			pArrotDateTime = Value
		End Set
	End Property

	Public Sub ClearArrotDateTime()
		pArrotDateTime = Date.MinValue
	End Sub

	''' <summary>
	''' Priority is the edit time, then the rounded time unless ExcludeArrot, then the original
	''' time, else Date.MinValue. Example: original 08:02 and rounded 08:00 with no edit give 08:00,
	''' or 08:02 with ExcludeArrot True; an edit at 08:05 gives 08:05 either way.
	''' </summary>
	Public ReadOnly Property ResultDateTime(Optional ByVal ExcludeArrot As Boolean = False) As Date
		Get
			If EditTimb IsNot Nothing Then
				Return EditTimb.DateTime
			ElseIf Not ExcludeArrot AndAlso pArrotDateTime > Date.MinValue Then
				Return pArrotDateTime
			ElseIf OrigTimb IsNot Nothing Then
				Return OrigTimb.DateTime
			Else
				Return Date.MinValue
			End If
		End Get
	End Property

	Public ReadOnly Property UserID() As Integer
		Get
			Return If(EditTimb Is Nothing, OrigTimb.UserID, EditTimb.UserID)
		End Get
	End Property

	Public ReadOnly Property FunctionKey() As Integer
		Get
			Return If(EditTimb Is Nothing, OrigTimb.FunctionKey, EditTimb.FunctionKey)
		End Get
	End Property

	Public ReadOnly Property EditDateTime() As Date
		Get
			Return If(EditTimb Is Nothing, Nothing, EditTimb.DateTime)
		End Get
	End Property

	Public ReadOnly Property OrigTimbID() As Integer
		Get
			Return If(OrigTimb Is Nothing, 0, OrigTimb.ID)
		End Get
	End Property

	Public ReadOnly Property OrigDateTime() As Date
		Get
			' Without an original, this falls back to the EditDateTime property.
			Return If(Not OrigTimb Is Nothing, OrigTimb.DateTime, EditDateTime)
		End Get
	End Property

	Public ReadOnly Property EditTimbID() As Integer
		Get
			Return If(EditTimb Is Nothing, 0, EditTimb.ID)
		End Get
	End Property

	''' <summary>
	''' Always writes two slots, original then edit, as data or filler. Each pair therefore takes
	''' the same space for a given version: 55 + 30 bytes when the edit slot is 30.
	''' </summary>
	Public Sub WriteToFile(ByVal BW As BinaryWriter, ByVal ArchiveVersion As ArchiveFormat)
		If OrigTimb IsNot Nothing Then
			OrigTimb.WriteToFile(BW)
		Else
			TimbInfo.WriteFillerToFile(BW)
		End If

		If EditTimb IsNot Nothing Then
			EditTimb.WriteToFile(BW, ArchiveVersion)
		Else
			TimbEditInfo.WriteFillerToFile(BW, ArchiveVersion)
		End If
	End Sub

	Public Shared Function FromBinaryReader(ByVal BR As BinaryReader, ByVal ArchiveVersion As ArchiveFormat) As TimbEditResultInfo
		' Both slots are read in the order WriteToFile wrote them, so the stream ends at the next
		' pair even when one slot is filler.
		Dim OrigTimb As TimbInfo = TimbInfo.FromBinaryReader(BR)
		Dim EditTimb As TimbEditInfo = TimbEditInfo.FromBinaryReader(BR, ArchiveVersion)

		' A pair needs at least one real record; an original without an edit comes back with
		' EditTimb as Nothing.
		If OrigTimb IsNot Nothing Then
			Dim Res As New TimbEditResultInfo(OrigTimb)
			If EditTimb IsNot Nothing Then Res.EditTimb = EditTimb
			Return Res
		ElseIf EditTimb IsNot Nothing Then
			Return New TimbEditResultInfo(EditTimb)
		Else
			Throw New ApplicationException("Archivio corrotto: timbratura originale e modificata assenti!")
		End If
	End Function

	Public Sub WriteToDB()
		' The original is written first because TimbInfo.WriteToDB assigns its new ID, which
		' SetOriginalID then copies into the edit before the edit is saved.
		If OrigTimb IsNot Nothing Then OrigTimb.WriteToDB()

		If EditTimb IsNot Nothing Then
			If OrigTimb IsNot Nothing Then EditTimb.SetOriginalID(OrigTimb.ID)
			' An edit read from the archive has ID 0, so this inserts it as a new row.
			EditTimb.WriteToDB()
		End If
	End Sub
End Class
