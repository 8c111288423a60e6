' Work code with an active flag. It can be built from plain values, from a data row or from a
' library work code, and it is written to the Workcodes table. Save upserts the row through a
' command that is created once and then reused with new parameter values.
Imports ZENMEFEN.Data

Public Class DBWorkCodeInfo
	Inherits ZENMEFEN.ZLib.WorkCodeInfo
	Implements ICloneable


	Public Sub New(ByVal Code As String, ByVal Description As String, ByVal Active As Boolean)
		MyBase.New(Code, Description)

		pActive = Active
	End Sub

	Public Sub New(ByVal DR As DataRow)
		' The Code column is converted to an integer before it is passed to the base constructor.
		MyBase.New(CInt(DR.Item("Code")), CStr(DR.Item("Description")))

		pActive = DR.Item("Active")
	End Sub

	Public Sub New(ByVal WK As ZENMEFEN.ZLib.WorkCodeInfo)
		MyBase.New(WK.Code, WK.Description)

		' A library work code has no active flag of its own, so it starts as active.
		pActive = True
	End Sub

	Public Sub Save()
		' Save is an instance method, so this Static command is kept per object: it is built on
		' that object's first Save and reused on later calls.
		Static Cmd As IDbCommand = Nothing

		If Cmd Is Nothing Then
			' INSERT OR REPLACE overwrites an existing row that clashes on a unique key instead of
			' failing, so the same call serves new and existing codes.
			Cmd = DM.CreateCommand("INSERT OR REPLACE INTO Workcodes (" & _
			                                                  "Code, " & _
			                                                  "Description, " & _
			                                                  "Active) " & _
			                                      "VALUES(" & _
			                                                  "@Code, " & _
			                                                  "@Description, " & _
			                                                  "@Active)", _
			                                       DM.CreateParameter("@Code", DbType.String, Nothing), _
			                                       DM.CreateParameter("@Description", DbType.String, Nothing), _
			                                       DM.CreateParameter("@Active", DbType.Boolean, True))
		End If

		DM.SetParameters(Cmd, New ParamValue("@Code", Code), _
		                      New ParamValue("@Description", Description), _
		                      New ParamValue("@Active", Active))

		DM.Execute(Cmd)
	End Sub

	Public Property Active() As Boolean
		Get
			Return pActive
		End Get
		Set(ByVal Value As Boolean)
			pActive = Value
		End Set
	End Property

	Public Function Clone() As Object Implements ICloneable.Clone
		Return New DBWorkCodeInfo(Code, Description, Active)
	End Function

	Private pActive As Boolean
End Class
