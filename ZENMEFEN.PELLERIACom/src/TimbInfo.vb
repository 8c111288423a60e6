' Clock-in record as stored in the database. It converts from a data row and from device or file
' records, and to database rows and a fixed 55-byte archive slot. Direction letters map to
' TimbDirectionEnum both ways. DaySummaryInfo and MonthSummaryInfo are plain holders of
' worked-time totals.
Imports System.IO
Imports ZENMEFEN.Data

Public Class TimbInfo
	Public ID As Integer
	Public DeviceID As Integer
	Public [DateTime] As Date
	Public UserID As Integer
	Public FunctionKey As Integer
	Public Source As ZLib.AttendanceType
	Public WorkCode As Long
	Public ReceiveDate As Date
	Public Exported As Boolean
	Public DownloadBatchID As Integer
	Public UserCode As String
	Public Direction As TimbDirectionEnum
	Public RefDate As Date?

	Public Sub New()

	End Sub

	''' <summary>
	''' Nothing gives NotSet, and "I" and "O" match in any case; anything else, including an empty
	''' string, throws. TimbDirectionEnumToChar is the inverse and turns NotSet back into Nothing.
	''' </summary>
	Public Shared Function TimbDirectionCharToEnum(ByVal TimbDirection As String) As TimbDirectionEnum
		If TimbDirection Is Nothing Then Return TimbDirectionEnum.NotSet

		Select Case TimbDirection.ToUpper
			Case "I" : Return TimbDirectionEnum.In
			Case "O" : Return TimbDirectionEnum.Out
			Case Else : Throw New ArgumentException("TimbDirection """ & TimbDirection & """ not valid")
		End Select
	End Function

	Public Shared Function TimbDirectionEnumToChar(ByVal TimbDirection As TimbDirectionEnum) As String
		Select Case TimbDirection
			Case TimbDirectionEnum.In : Return "I"
			Case TimbDirectionEnum.Out : Return "O"
			Case TimbDirectionEnum.NotSet : Return Nothing
			Case Else : Throw New ArgumentException("TimbDirection " & TimbDirection.ToString & " not valid")
		End Select
	End Function

	Public Shared Function FromDataRow(ByVal DR As DataRow) As TimbInfo
		' The Direction column goes through TimbDirectionCharToEnum, so a missing value reads as
		' NotSet and an unknown letter throws.
		Return New TimbInfo() With _
		 {.ID = CInt(DR.Item("ID")), _
		  .DeviceID = DR.GetValue(Of Integer)("Device", 0), _
		  .DateTime = CDate(DR.Item("DateTime")), _
		  .UserID = CInt(DR.Item("User")), _
		  .FunctionKey = DR.GetValue(Of Integer)("FunctionKey", &HFF), _
		  .Source = DR.GetValue(Of Integer)("Source", &HFF), _
		  .WorkCode = DR.GetValue(Of Long)("WorkCode", 0), _
		  .ReceiveDate = CDate(DR.Item("ReceiveDate")), _
		  .Exported = CBool(DR.Item("Exported")), _
		  .DownloadBatchID = DR.GetValue(Of Integer)("DownloadBatch", 0), _
		  .UserCode = DR.GetValue(Of String)("UserCode", Nothing), _
		  .Direction = TimbDirectionCharToEnum(DR.GetValue(Of String)("Direction", Nothing)), _
		  .RefDate = DR.GetNullable(Of Date)("RefDate")}
	End Function

	''' <summary>
	''' 55 is 1 header + 4 ID + 4 device + 8 date ticks + 4 user + 4 key + 1 source + 8 work code +
	''' 8 receive ticks + 1 exported + 4 batch + 8 user code.
	''' </summary>
	Public Const RecordLen As Integer = 55
	Public Const HeaderData As Byte = &H45
	Public Const HeaderEmpty As Byte = &H46

	Public Shared Function FromBinaryReader(ByVal BR As BinaryReader) As TimbInfo
		Dim Temp As New TimbInfo

		With Temp
			Select Case BR.ReadByte
				Case HeaderData
					.ID = BR.ReadInt32
					.DeviceID = BR.ReadInt32
					.DateTime = New Date(BR.ReadInt64)
					.UserID = BR.ReadInt32
					.FunctionKey = BR.ReadInt32
					.Source = BR.ReadByte
					.WorkCode = BR.ReadInt64
					.ReceiveDate = New Date(BR.ReadInt64)
					.Exported = BR.ReadBoolean
					.DownloadBatchID = BR.ReadInt32()

					Dim UserCode() As Byte = BR.ReadBytes(8)
					' A zero first byte means no user code; otherwise the 8 bytes are read as
					' ASCII and the trailing pad spaces are trimmed.
					If UserCode(0) <> &H0 Then
						.UserCode = System.Text.ASCIIEncoding.ASCII.GetString(UserCode).TrimEnd
					Else
						.UserCode = Nothing
					End If

					Return Temp


				Case HeaderEmpty
					' Skips the remaining 54 bytes so the reader lands on the next slot.
					BR.ReadBytes(RecordLen - 1)
					Return Nothing

				Case Else
					Throw New System.ApplicationException("Archivio corrotto! Il record non inizia con il carattere previsto")
			End Select
		End With
	End Function

	''' <summary>
	''' Builds an unsaved record with ID 0, received now, not exported, and with no user code,
	''' direction or reference date; the device status becomes the function key.
	''' </summary>
	Public Shared Function FromAttendanceRecord(ByVal Rec As ZLib.AttendanceRecord, ByVal UserID As Integer, ByVal DeviceID As Integer, ByVal DownloadBatchID As Integer) As TimbInfo
		Return New TimbInfo() With {.ID = 0, _
		                            .DeviceID = DeviceID, _
		                            .DateTime = Rec.DateTime, _
		                            .UserID = UserID, _
		                            .FunctionKey = Rec.Status, _
		                            .Source = Rec.Type, _
		                            .WorkCode = Rec.WorkCode, _
		                            .ReceiveDate = Now, _
		                            .Exported = False, _
		                            .DownloadBatchID = DownloadBatchID, _
		                            .UserCode = Nothing, _
		                            .Direction = TimbDirectionEnum.NotSet, _
		                            .RefDate = Nothing}
	End Function

	''' <summary>
	''' Same as FromAttendanceRecord, except the source comes from the file record's reading medium.
	''' </summary>
	Public Shared Function FromTimbFileRecord(ByVal Rec As TimbFileRecordInfo, ByVal UserID As Integer, ByVal DeviceID As Integer, ByVal DownloadBatchID As Integer) As TimbInfo
		Return New TimbInfo() With {.ID = 0, _
		                            .DeviceID = DeviceID, _
		                            .DateTime = Rec.DateTime, _
		                            .UserID = UserID, _
		                            .FunctionKey = Rec.Status, _
		                            .Source = Rec.AttendanceType, _
		                            .WorkCode = Rec.WorkCode, _
		                            .ReceiveDate = Now, _
		                            .Exported = False, _
		                            .DownloadBatchID = DownloadBatchID, _
		                            .UserCode = Nothing, _
		                            .Direction = TimbDirectionEnum.NotSet, _
		                            .RefDate = Nothing}
	End Function

	''' <summary>
	''' Always inserts a new row and stores the returned ID in this object.
	''' </summary>
	Public Function WriteToDB(Optional ByVal UseDM As DataMaster = Nothing) As Integer
		ID = DB.InsertTimb(DeviceID, [DateTime], UserID, Me.UserCode, FunctionKey, Source, WorkCode, DownloadBatchID, Me.Direction, Me.RefDate, UseDM)
		Return ID
	End Function

	''' <summary>
	''' Sends only the direction and reference date, and returns what DB.UpdateTimb reports.
	''' </summary>
	Public Function UpdateToDB(Optional ByVal UseDM As DataMaster = Nothing) As Boolean
		Return DB.UpdateTimb(ID, Me.Direction, Me.RefDate, UseDM)
	End Function

	Public Sub WriteToFile(ByVal BW As BinaryWriter)
		BW.Write(CType(HeaderData, Byte))
		' The ID slot is always written as 0, so a record read back has ID 0 until WriteToDB gives
		' it one.
		BW.Write(CType(0, Int32))
		BW.Write(CType(DeviceID, Int32))
		BW.Write([DateTime].Ticks)
		BW.Write(UserID)
		BW.Write(FunctionKey)
		' Source is written as a single byte, matching the one byte FromBinaryReader reads.
		BW.Write(CType(Source, Byte))
		BW.Write(WorkCode)
		' Direction and RefDate are not archived, so a restored record has NotSet and Nothing.
		BW.Write(ReceiveDate.Ticks)
		BW.Write(Exported)
		BW.Write(CType(DownloadBatchID, Int32))
		Dim UserCode() As Byte
		If Not Me.UserCode Is Nothing Then
			' Padded with spaces to eight characters, which FromBinaryReader trims off.
			UserCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Me.UserCode.PadRight(8))
		Else
			' A missing user code is written as eight zero bytes, which is what FromBinaryReader
			' tests for in the first byte.
			ReDim UserCode(7)
		End If
		BW.Write(UserCode)
	End Sub

	Public Shared Sub WriteFillerToFile(ByVal BW As BinaryWriter)
		' Gives exactly RecordLen bytes, zero after the header byte.
		Dim Buff(RecordLen - 1) As Byte
		Buff(0) = HeaderEmpty
		BW.Write(Buff)
	End Sub
End Class

Public Class DaySummaryInfo
	Public UserWorkedTime As TimeSpan
End Class

Public Class MonthSummaryInfo
	Inherits DaySummaryInfo

	Public UserWorkedDays As Integer
	Public MonthDays As Integer
	Public WorkingDays As Integer
	Public Holidays As Integer
End Class
