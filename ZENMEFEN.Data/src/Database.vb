Option Strict On
Option Explicit On

'.Net DbType Enum can assume these values:
'AnsiString
'Binary
'Byte
'Boolean
'Currency
'Date
'DateTime
'Decimal
'Double
'Guid
'Int16
'Int32
'Int64
'Object
'SByte
'Single
'String
'Time
'UInt16
'UInt32
'UInt64
'VarNumeric
'AnsiStringFixedLength
'StringFixedLength


#Region " Classe TrimmedStringCollection "
'Classe di controllo di una StringCollection, che fa il trim automatico delle stringhe
' inserite al suo interno.
Public Class TrimmedStringCollection
 Inherits System.Collections.CollectionBase

 'Vars
 Protected pParent As SQLSelectQuery

 'Construction
 Friend Sub New(ByVal Parent As SQLSelectQuery)
  ' Kept so ParametersStringCollection can register parameters on the query that owns this list.
  pParent = Parent
 End Sub

 'Properties
 Public ReadOnly Property Parent() As SQLSelectQuery
  Get
   Return pParent
  End Get
 End Property

 Public Property Item(ByVal index As Int32) As String
  Get
   Return CType(List.Item(index), String)
  End Get
  Set(ByVal Value As String)
   List.Item(index) = Value.Trim
  End Set
 End Property

 'Methods
 Public Function Add(ByVal value As String) As Int32
  ' Nothing throws NullReferenceException here, before OnValidate runs. Returns the index of the
  ' new item.
  Return List.Add(value.Trim)
 End Function

 Public Sub AddRange(ByVal Items() As String)
  For Each str As String In Items
   Add(str)
  Next
 End Sub

 ''' <summary>
 ''' IndexOf, Remove and Contains trim their argument, so " a " finds the stored "a".
 ''' </summary>
 Public Function IndexOf(ByVal value As String) As Int32
  Return List.IndexOf(value.Trim)
 End Function

 Public Sub Insert(ByVal index As Int32, ByVal value As String)
  List.Insert(index, value.Trim)
 End Sub

 Public Sub Remove(ByVal value As String)
  List.Remove(value.Trim)
 End Sub

 Public Function Contains(ByVal value As String) As Boolean
  Return MyBase.List.Contains(value.Trim)
 End Function

 ''' <summary>
 ''' CollectionBase calls this before every insert and replace, so values set through Item are
 ''' checked too. A Nothing value throws NullReferenceException at GetType.
 ''' </summary>
 Protected Overrides Sub OnValidate(ByVal value As Object)
  ' Validate type of MyBase.
  If Not GetType(String).IsAssignableFrom(value.GetType) Then
   Throw New ArgumentException("value must be of type String.", "value")
  End If
 End Sub

End Class
#End Region

#Region " Classe CondizioniStringCollection "
''' <summary>
''' WHERE conditions whose Add overloads also register the matching parameter on the parent query,
''' where DBCommand picks it up.
''' </summary>
Public Class ParametersStringCollection
 Inherits TrimmedStringCollection

 'Construction
 Friend Sub New(ByVal Parent As SQLSelectQuery)
  MyBase.New(Parent)
 End Sub

 Public Overloads Sub Add(ByVal FieldStr As String, ByVal ParamName As String, ByVal ParamType As DbType, ByVal Value As Object)
  ' The condition is stored before the parameter. If the parameter name already exists,
  ' ParametersList throws and the condition stays in the list without its new parameter. The same
  ' holds for every overload below.
  Add(FieldStr)
  Dim param As New ParameterInfo(ParamName, ParamType)
  param.Value = Value
  Parent.WhereDBParameters.Add(param)
 End Sub

 Public Overloads Sub Add(ByVal FieldStr As String, ByVal ParamName As String, ByVal ParamType As DbType, ByVal Size As Integer, ByVal Value As Object)
  Add(FieldStr)
  Dim param As New ParameterInfo(ParamName, ParamType, Size)
  param.Value = Value
  Parent.WhereDBParameters.Add(param)
 End Sub

 ''' <summary>
 ''' Aggiunge il campo alla stringa della query e il parametro alla collection del SQL
 ''' </summary>
 Public Overloads Sub Add(ByVal FieldStr As String, ByVal ParamName As String, ByVal ParamType As DbType, ByVal Precision As Byte, ByVal Scale As Byte, ByVal Value As Object)
  Add(FieldStr)
  Dim param As New ParameterInfo(ParamName, ParamType)
  param.Precision = Precision
  param.Scale = Scale
  param.Value = Value
  Parent.WhereDBParameters.Add(param)
 End Sub

 ''' <summary>
 ''' The given parameter is stored as is, so later changes to it show up in every command built
 ''' afterwards.
 ''' </summary>
 Public Overloads Sub Add(ByVal FieldStr As String, ByVal Param As IDbDataParameter)
  Add(FieldStr)
  Parent.WhereDBParameters.Add(Param)
 End Sub

 ''' <summary>
 ''' Registers a parameter without adding condition text. Use it for placeholders already written
 ''' into conditions, for example those passed in the constructor's WhereString.
 ''' </summary>
 Public Sub AddSQLParam(ByVal ParamName As String, ByVal ParamType As DbType, ByVal Value As Object)
  Dim param As New ParameterInfo(ParamName, ParamType)
  param.Value = Value
  Parent.WhereDBParameters.Add(param)
 End Sub

 Public Sub AddSQLParam(ByVal ParamName As String, ByVal ParamType As DbType, ByVal Size As Integer, ByVal Value As Object)
  Dim param As New ParameterInfo(ParamName, ParamType, Size)
  param.Value = Value
  Parent.WhereDBParameters.Add(param)
 End Sub

 Public Sub AddSQLParam(ByVal ParamName As String, ByVal ParamType As DbType, ByVal Precision As Byte, ByVal Scale As Byte, ByVal Value As Object)
  Dim param As New ParameterInfo(ParamName, ParamType)
  param.Precision = Precision
  param.Scale = Scale
  param.Value = Value
  Parent.WhereDBParameters.Add(param)
 End Sub

End Class
#End Region

#Region " Classe ParameterInfo "
''' <summary>
''' Classe di raccolta delle property dei vari tipi di parametri.
''' </summary>
Public Class ParameterInfo
 Implements IDbDataParameter

 ''' <summary>
 ''' Provider-neutral holder. DBCommand passes only name, DbType, precision, scale and value to the
 ''' command, so Size, Direction, SourceColumn and IsNullable set here never reach the database.
 ''' </summary>
 Dim pPrecision As Byte
 Public Property Precision() As Byte Implements IDbDataParameter.Precision
  Get
   Return pPrecision
  End Get
  Set(ByVal value As Byte)
   pPrecision = value
  End Set
 End Property

 Dim pScale As Byte
 Public Property Scale() As Byte Implements IDbDataParameter.Scale
  Get
   Return pScale
  End Get
  Set(ByVal value As Byte)
   pScale = value
  End Set
 End Property

 Dim pSize As Integer
 Public Property Size() As Integer Implements IDbDataParameter.Size
  Get
   Return pSize
  End Get
  Set(ByVal value As Integer)
   pSize = value
  End Set
 End Property

 Dim pDbType As DbType

 Public Property DbType() As DbType Implements IDbDataParameter.DbType
  Get
   Return pDbType
  End Get
  Set(ByVal value As DbType)
   pDbType = value
  End Set
 End Property

 Dim pDirection As ParameterDirection
 Public Property Direction() As ParameterDirection Implements IDbDataParameter.Direction
  Get
   Return pDirection
  End Get
  Set(ByVal value As ParameterDirection)
   pDirection = value
  End Set
 End Property

 ''' <summary>
 ''' Nullable by default. The property is read-only, so only the last constructor can change it.
 ''' </summary>
 Dim pIsNullable As Boolean = True
 Public ReadOnly Property IsNullable() As Boolean Implements IDbDataParameter.IsNullable
  Get
   Return pIsNullable
  End Get
 End Property

 Dim pParameterName As String
 Public Property ParameterName() As String Implements IDbDataParameter.ParameterName
  Get
   Return pParameterName
  End Get
  Set(ByVal value As String)
   pParameterName = value
  End Set
 End Property

 Dim pSourceColumn As String
 Public Property SourceColumn() As String Implements IDbDataParameter.SourceColumn
  Get
   Return pSourceColumn
  End Get
  Set(ByVal value As String)
   pSourceColumn = value
  End Set
 End Property

 Dim pSourceVersion As DataRowVersion
 Public Property SourceVersion() As DataRowVersion Implements IDbDataParameter.SourceVersion
  Get
   Return pSourceVersion
  End Get
  Set(ByVal value As DataRowVersion)
   pSourceVersion = value
  End Set
 End Property

 Dim pValue As Object
 Public Property Value() As Object Implements IDbDataParameter.Value
  Get
   Return pValue
  End Get
  Set(ByVal value As Object)
   pValue = value
  End Set
 End Property

 'Constructors
 Public Sub New()
 End Sub

 Public Sub New(ByVal ParameterName As String, ByVal DbType As System.Data.DbType)
  Me.ParameterName = ParameterName
  Me.DbType = DbType
 End Sub

 Public Sub New(ByVal ParameterName As String, ByVal DbType As System.Data.DbType, ByVal Size As Integer)
  Me.New(ParameterName, DbType)
  pSize = Size
 End Sub

 Public Sub New(ByVal ParameterName As String, ByVal DbType As System.Data.DbType, ByVal Size As Integer, ByVal SourceColumn As String)
  Me.New(ParameterName, DbType, Size)
  pSourceColumn = SourceColumn
 End Sub

 Public Sub New(ByVal ParameterName As String, ByVal DbType As System.Data.DbType, ByVal Size As Integer, _
                ByVal Direction As System.Data.ParameterDirection, ByVal Precision As Byte, ByVal SourceColumn As String)
  Me.New(ParameterName, DbType, Size, SourceColumn)
  pDirection = Direction
  pPrecision = Precision
 End Sub

 Public Sub New(ByVal ParameterName As String, ByVal DbType As System.Data.DbType, ByVal Size As Integer, _
                ByVal Direction As System.Data.ParameterDirection, ByVal Precision As Byte, ByVal SourceColumn As String, ByVal IsNullable As Boolean)
  Me.New(ParameterName, DbType, Size, SourceColumn)
  pDirection = Direction
  pPrecision = Precision
  pIsNullable = IsNullable
 End Sub
End Class
#End Region

#Region " Classe ParametersList "
Public Class ParametersList
 Inherits System.Collections.ObjectModel.KeyedCollection(Of String, IDbDataParameter)

 Public Sub New()
 End Sub

 Protected Overloads Overrides Function GetKeyForItem(ByVal item As IDbDataParameter) As String
  Return item.ParameterName
 End Function

End Class
#End Region

#Region " Classe SQLSelectQuery "
''' <summary>
''' SELECT builder. The SQL text is rebuilt by ToString on every call, while parameter values
''' travel separately through WhereDBParameters.
''' </summary>
Public Class SQLSelectQuery
 Implements ICloneable

 'Vars
 Protected pTableName As String
 ''' <summary>
 ''' Field initializers run before any constructor body, so these collections already exist when
 ''' the constructors call AddRange.
 ''' </summary>
 Protected pFields As New TrimmedStringCollection(Me)
 ''' <summary>
 ''' Constructors that take no operator leave this at the enum's zero value.
 ''' </summary>
 Protected pWhereBooleanOperator As WhereBooleanOperatorEnum
 Protected pWhereParams As New ParametersStringCollection(Me)
 Protected pOrderParams As New TrimmedStringCollection(Me)
 Protected pGroupBy As New TrimmedStringCollection(Me)
 Protected pWhereDBParameters As New ParametersList

 Friend ReadOnly Property WhereDBParameters() As ParametersList
  Get
   Return pWhereDBParameters
  End Get
 End Property


 'Methods
 Protected Function CombineCollection(ByVal Coll As ICollection, ByVal Separator As String) As String
  ' An empty collection gives "". Example: {"a", "b"} with ", " gives "a, b".
  Dim first As Boolean = True
  Dim ret As New System.Text.StringBuilder
  Dim sub_str As String
  For Each sub_str In Coll
   If Not first Then ret.Append(Separator)
   ret.Append(sub_str)
   first = False
  Next

  Return ret.ToString
 End Function

 Protected ReadOnly Property WhereBooleanOperatorString() As String
  Get
   Select Case pWhereBooleanOperator
    Case WhereBooleanOperatorEnum.AND : Return "AND"
    Case WhereBooleanOperatorEnum.OR : Return "OR"
    ' An undefined operator value produces text that is not valid SQL, so running the statement
    ' fails.
    Case Else : Return "[OPERATORE ERRATO]"
   End Select
  End Get
 End Property

 'Construction
 Public Sub New(ByVal TableName As String)
  pTableName = TableName
 End Sub

 ''' <summary>
 ''' Crea la query specificando le colonne che dovranno far parte della SELECT come parametri separati.
 ''' </summary>
 ''' <remarks>Questa forma del costruttore Ã¨ considerata obsoleta, ma Ã¨ stata mantenuta per compatibilitÃ .
 ''' E' preferibile utilizzare la forma di costruttore in cui si specificano le colonne come singola stringa
 ''' separata da virgole.</remarks>
 <Obsolete("Utilizzare una stringa separata da , anzi che argomenti separati per i parametri!")> _
 Protected Sub New(ByVal TableName As String, ByVal ParamArray Fields() As String)
  pTableName = TableName
  pFields.AddRange(Fields)
 End Sub

 ''' <summary>
 ''' Crea la query specificando le colonne che dovranno far parte della SELECT, come singola stringa 
 ''' separata da virgole.
 ''' </summary>
 Public Sub New(ByVal TableName As String, ByVal FieldsString As String)
  pTableName = TableName
  If FieldsString IsNot Nothing AndAlso FieldsString.Trim <> "" Then
   ' Split on every comma, with each piece trimmed. A blank piece, as in "a,,b", is kept as an
   ' empty entry and gives "a, , b". Nothing or a blank string adds no fields.
   pFields.AddRange(FieldsString.Split(","c))
  End If
 End Sub

 ''' <summary>
 ''' Crea la query specificando le colonne da utilizzare e le clausole ORDER BY.
 ''' </summary>
 Public Sub New(ByVal TableName As String, ByVal FieldsString As String, ByVal OrderString As String)
  Me.pTableName = TableName
  If FieldsString IsNot Nothing AndAlso FieldsString.Trim <> "" Then
   pFields.AddRange(FieldsString.Split(","c))
  End If
  If OrderString IsNot Nothing AndAlso OrderString.Trim <> "" Then
   pOrderParams.AddRange(OrderString.Split(","c))
  End If
 End Sub

 ''' <summary>
 ''' Crea la query specificando le colonne da utilizzare, le clausole where e le clausole ORDER BY.<P>
 ''' </summary>
 ''' <param name="TableName">Nome della tabella cui si riferisce la SELECT</param>
 ''' <param name="FieldsString">Elenco delle colonne da utilizzare, separate da virgola</param>
 ''' <param name="WhereString">Clausole where associate, separate da virgola</param>
 ''' <param name="OrderString">Clausole order associate, separate da virgola</param>
 Public Sub New(ByVal TableName As String, ByVal FieldsString As String, ByVal WhereString As String, ByVal OrderString As String)
  pTableName = TableName
  If FieldsString IsNot Nothing AndAlso FieldsString.Trim <> "" Then
   pFields.AddRange(FieldsString.Split(","c))
  End If
  If WhereString IsNot Nothing AndAlso WhereString.Trim <> "" Then
   ' Each comma starts a new condition, so a condition that contains a comma is cut apart. For
   ' example, "x IN (1, 2)" becomes "x IN (1 AND 2)" when joined with AND.
   pWhereParams.AddRange(WhereString.Split(","c))
  End If
  If OrderString IsNot Nothing AndAlso OrderString.Trim <> "" Then
   pOrderParams.AddRange(OrderString.Split(","c))
  End If
 End Sub

 ''' <summary>
 ''' Crea la query specificando le colonne da utilizzare, le clausole where, le clausole GROUP e le clausole ORDER BY.<P>
 ''' Le clausole WHERE vengono congiunte dall'operatore AND.
 ''' </summary>
 ''' <param name="TableName">Nome della tabella cui si riferisce la SELECT</param>
 ''' <param name="FieldsString">Elenco delle colonne da utilizzare, separate da virgola</param>
 ''' <param name="WhereString">Clausole where associate, separate da virgola</param>
 ''' <param name="OrderString">Clausole order associate, separate da virgola</param>
 ''' <param name="GroupBy">Clausole di raggruppamento separate da virgola</param>
 Public Sub New(ByVal TableName As String, ByVal FieldsString As String, ByVal WhereString As String, ByVal OrderString As String, ByVal GroupBy As String)
  pTableName = TableName
  If FieldsString IsNot Nothing AndAlso FieldsString.Trim <> "" Then
   pFields.AddRange(FieldsString.Split(","c))
  End If
  If WhereString IsNot Nothing AndAlso WhereString.Trim <> "" Then
   pWhereParams.AddRange(WhereString.Split(","c))
  End If
  If OrderString IsNot Nothing AndAlso OrderString.Trim <> "" Then
   pOrderParams.AddRange(OrderString.Split(","c))
  End If
  If GroupBy IsNot Nothing AndAlso GroupBy.Trim <> "" Then
   pGroupBy.AddRange(GroupBy.Split(","c))
  End If
 End Sub

 ''' <summary>
 ''' Crea la query specificando le colonne da utilizzare, le clausole where, l'operatore booleano con cui
 ''' congiungere le clausole where, e infine specificando le colonne per le ORDER BY.
 ''' E' preferibile l'uso del costruttore senza operatore, che congiunge le clausole where tramite AND.
 ''' </summary>
 Public Sub New(ByVal TableName As String, ByVal FieldsString As String, ByVal WhereString As String, _
                ByVal WhereOperator As WhereBooleanOperatorEnum, ByVal OrderString As String)
  pTableName = TableName
  If FieldsString IsNot Nothing AndAlso FieldsString.Trim <> "" Then
   pFields.AddRange(FieldsString.Split(","c))
  End If
  If WhereString IsNot Nothing AndAlso WhereString.Trim <> "" Then
   pWhereParams.AddRange(WhereString.Split(","c))
  End If
  pWhereBooleanOperator = WhereOperator
  If OrderString IsNot Nothing AndAlso OrderString.Trim <> "" Then
   pOrderParams.AddRange(OrderString.Split(","c))
  End If
 End Sub

 'Methods
 Public Overrides Function ToString() As String
  Dim SQL As New System.Text.StringBuilder
  ' With no fields the list is "*". Clauses always follow in the order WHERE, GROUP BY, ORDER BY,
  ' and each is left out when its list is empty.
  SQL.Append("SELECT ")

  'Fields
  If pFields.Count > 0 Then
   SQL.Append(Me.CombineCollection(pFields, ", "))
  Else
   SQL.Append("*")
  End If

  ' The table name is inserted exactly as given, with no quoting.
  SQL.Append(" FROM " & pTableName)

  'Where
  If pWhereParams.Count > 0 Then
   ' Example: fields "a, b", conditions "x = @x,y = @y" with AND, and order "a" give "SELECT a, b
   ' FROM T WHERE x = @x AND y = @y ORDER BY a".
   SQL.Append(" WHERE " & Me.CombineCollection(pWhereParams, " " & Me.WhereBooleanOperatorString & " "))
  End If

  'Group By
  If pGroupBy.Count > 0 Then
   SQL.Append(" GROUP BY " & Me.CombineCollection(pGroupBy, ", "))
  End If

  'Order
  If pOrderParams.Count > 0 Then
   SQL.Append(" ORDER BY " & Me.CombineCollection(pOrderParams, ", "))
  End If

  Return SQL.ToString
 End Function

 'Proprietà
 ''' <summary>Restituisce o modifica il Nome della tabella cui si riferisce la SELECT</summary>
 Public Property TableName() As String
  Get
   Return pTableName
  End Get
  Set(ByVal Value As String)
   pTableName = Value
  End Set
 End Property

 ''' <summary>Restituisce l'elenco dei campi da utilizzare nella SELECT</summary>
 Public ReadOnly Property Fields() As TrimmedStringCollection
  Get
   Return pFields
  End Get
 End Property

 ''' <summary>Restituisce un array delle condizioni di selezione</summary>
 Public ReadOnly Property WhereParams() As ParametersStringCollection
  Get
   Return pWhereParams
  End Get
 End Property

 ''' <summary>Restituisce o modifica l'operatore booleano da utilizzare per concatenare più condizioni 
 ''' nelle clausole WHERE.</summary>
 Public Property WhereBooleanOperator() As WhereBooleanOperatorEnum
  Get
   Return pWhereBooleanOperator
  End Get
  Set(ByVal Value As WhereBooleanOperatorEnum)
   pWhereBooleanOperator = Value
  End Set
 End Property

 ''' <summary>Restituisce un array dei campi per l'ordinamento finale.</summary>
 Public ReadOnly Property OrderParams() As TrimmedStringCollection
  Get
   Return pOrderParams
  End Get
 End Property

 ''' <summary>
 ''' Raggruppamento (GROUP BY)
 ''' </summary>
 Public ReadOnly Property GroupBy() As TrimmedStringCollection
  Get
   Return pGroupBy
  End Get
 End Property

 ''' <summary>
 ''' Aggiunge le colonne corrispondenti alla tabella specificata
 ''' </summary>
 Public Sub AddFields(ByVal DataTable As DataTable)
  Dim Column As DataColumn
  For Each Column In DataTable.Columns
   ' One field per column, added by name without quoting. A Nothing table throws.
   pFields.Add(Column.ColumnName)
  Next
 End Sub

 ''' <summary>
 ''' Restituisce la DBCommand relativa alla query
 ''' </summary>
 ''' <param name="DM">DataMaster che si occuperÃ  della creazione del DBCommand</param>
 Default Public ReadOnly Property DBCommand(ByVal DM As DataMaster) As IDbCommand
  Get
   ' Every access builds a new command from the current text. Nothing here keeps a reference to
   ' it, so the caller must dispose it.
   Dim CMD As IDbCommand = DM.CreateCommand(Me.ToString)
   ' Copied so the command runs inside the DataMaster's transaction.
   CMD.Transaction = DM.Transaction

   'Parametri
   For Each Param As IDbDataParameter In WhereDBParameters
    DataMaster.CreateParameter(CMD, Param.ParameterName, Param.DbType, Param.Precision, Param.Scale, Param.Value)
   Next

   Return CMD
  End Get
 End Property

 ''' <summary>
 ''' Crea una copia di questo oggetto
 ''' </summary>
 Public Function Clone() As Object Implements System.ICloneable.Clone
  ' The copy is always a plain SQLSelectQuery, whatever the runtime type of Me. The entries of
  ' WhereDBParameters are shared with the copy, not duplicated.
  Dim Q As New SQLSelectQuery(Me.TableName)
  Dim Field As String
  For Each Field In Me.Fields
   Q.Fields.Add(Field)
  Next
  For Each Field In Me.WhereParams
   Q.WhereParams.Add(Field)
  Next
  Q.WhereBooleanOperator = Me.WhereBooleanOperator
  For Each Field In Me.OrderParams
   Q.OrderParams.Add(Field)
  Next
  For Each Field In Me.GroupBy
   Q.GroupBy.Add(Field)
  Next
  For Each Param As IDbDataParameter In Me.WhereDBParameters
   Q.WhereDBParameters.Add(Param)
  Next
  Return Q
 End Function

End Class
#End Region
