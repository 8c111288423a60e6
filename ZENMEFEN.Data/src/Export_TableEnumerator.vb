' Defines the row cursor that every exporter reads. A concrete enumerator reports a row count, is
' moved to a row by index, and then answers field values and row colours for that row only. Column
' metadata is built by OnGetColumns on first use and cached, and the Columns property rebuilds it
' only on request. The shared GetTableEnumerator factory maps each supported control or table type
' to its enumerator. SetCurrentRowIndex must come before any value or colour read, because the
' subclasses keep the current row in a field that is empty until then.
Imports System.Collections.ObjectModel

Partial Public Class Export
    Public MustInherit Class TableEnumerator
        ''' <summary>
        ''' Immutable description of one column. Index is the source's own column index, which each
        ''' subclass uses to reach the cell.
        ''' </summary>
        Public Class ColumnInfo
            Public ReadOnly Name As String
            Public ReadOnly Index As Integer
            Public ReadOnly Title As String
            Public ReadOnly Visible As Boolean
            Public ReadOnly DataType As Type
            Public ReadOnly Align As ColumnAlign

            ''' <summary>
            ''' Shortest form: the title equals the name, and the column is visible, String typed
            ''' and left aligned.
            ''' </summary>
            Public Sub New(Name As String, Index As Integer)
                Me.Name = Name
                Me.Index = Index
                Title = Name
                Visible = True
                DataType = GetType(String)
                Align = ColumnAlign.Left
            End Sub

            Public Sub New(Name As String, Index As Integer, Title As String)
                Me.Name = Name
                Me.Index = Index
                Me.Title = Title
                Visible = True
                DataType = GetType(String)
                Align = ColumnAlign.Left
            End Sub

            Public Sub New(Name As String, Index As Integer, Title As String, Visible As Boolean, DataType As Type, Align As ColumnAlign)
                Me.Name = Name
                Me.Index = Index
                Me.Title = Title
                Me.Visible = Visible
                Me.DataType = DataType
                Me.Align = Align
            End Sub
        End Class

        ''' <summary>
        ''' Keyed by Name with case-insensitive comparison, so "Qty" and "QTY" are the same key.
        ''' Adding two such names throws ArgumentException, and lookups by name ignore case.
        ''' </summary>
        Public Class ColumnsList
            Inherits KeyedCollection(Of String, ColumnInfo)

            Public Sub New()
                MyBase.New(StringComparer.OrdinalIgnoreCase)
            End Sub

            Protected Overrides Function GetKeyForItem(item As ColumnInfo) As String
                Return item.Name
            End Function
        End Class

        Public Enum ColumnAlign
            Left
            Center
            Right
        End Enum

        Private pColumns As ColumnsList = Nothing
        Private pName As String

        Protected MustOverride Function OnGetColumns() As ColumnsList
        Protected MustOverride Function OnGetFieldValue(Col As ColumnInfo) As Object
        Protected MustOverride Sub OnSetFieldValue(Col As ColumnInfo, Value As Object)
        Protected MustOverride Function OnGetRowCount() As Integer
        Protected MustOverride Sub OnSetCurrentRowIndex(Index As Integer)
        ''' <summary>
        ''' Defaults for sources without per-row colours: the system window background and window
        ''' text colours.
        ''' </summary>
        Protected Overridable Function OnGetRowBackgroundColor() As Color
            Return SystemColors.Window
        End Function

        Protected Overridable Function OnGetRowForegroundColor() As Color
            Return SystemColors.WindowText
        End Function

        Protected Sub New(Name As String)
            Me.pName = Name
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return pName
            End Get
        End Property

        ''' <summary>
        ''' With ForceRefresh False the first list built is reused, so changes to the source's
        ''' columns are not seen until a refresh is requested.
        ''' </summary>
        Public ReadOnly Property Columns(Optional ForceRefresh As Boolean = False) As ColumnsList
            Get
                If pColumns Is Nothing OrElse ForceRefresh Then pColumns = OnGetColumns()
                Return pColumns
            End Get
        End Property

        Public Function ContainsColumn(ColumnName As String) As Boolean
            Return Columns(False).Contains(ColumnName)
        End Function

        Public Function GetRowCount() As Integer
            Return OnGetRowCount()
        End Function

        Public Sub SetCurrentRowIndex(Index As Integer)
            OnSetCurrentRowIndex(Index)
        End Sub

        ''' <summary>
        ''' Finds the column by its position in the cached list; a position outside the list throws
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Public Property FieldValue(FieldIndex As Integer) As Object
            Get
                Return OnGetFieldValue(Columns(False).Item(FieldIndex))
            End Get
            Set(value As Object)
                OnSetFieldValue(Columns(False).Item(FieldIndex), value)
            End Set
        End Property

        ''' <summary>
        ''' The name lookup ignores case, and a missing name throws KeyNotFoundException, so callers
        ''' check ContainsColumn first.
        ''' </summary>
        Public Property FieldValue(FieldName As String) As Object
            Get
                Return OnGetFieldValue(Columns(False).Item(FieldName))
            End Get
            Set(value As Object)
                OnSetFieldValue(Columns(False).Item(FieldName), value)
            End Set
        End Property

        Public Property FieldValue(Col As ColumnInfo) As Object
            Get
                Return OnGetFieldValue(Col)
            End Get
            Set(value As Object)
                OnSetFieldValue(Col, value)
            End Set
        End Property

        Public ReadOnly Property RowBackgroundColor As Color
            Get
                Return OnGetRowBackgroundColor()
            End Get
        End Property

        Public ReadOnly Property RowForegroundColor As Color
            Get
                Return OnGetRowForegroundColor()
            End Get
        End Property

        ''' <summary>
        ''' Accepts the exact type or any subclass, testing DataGridView, then ListView, then
        ''' DataTable. Any other type throws NotImplementedException, and Nothing throws
        ''' NullReferenceException at GetType.
        ''' </summary>
        Public Shared Function GetTableEnumerator(SourceObject As Object) As TableEnumerator
            Dim T As Type = SourceObject.GetType
            If T Is GetType(DataGridView) OrElse T.IsSubclassOf(GetType(DataGridView)) Then
                Return New DataGridViewEnumerator(CType(SourceObject, DataGridView))
            ElseIf T Is GetType(ListView) OrElse T.IsSubclassOf(GetType(ListView)) Then
                Return New ListViewEnumerator(CType(SourceObject, ListView))
            ElseIf T Is GetType(DataTable) OrElse T.IsSubclassOf(GetType(DataTable)) Then
                Return New DataTableEnumerator(CType(SourceObject, DataTable))
            Else
                Throw New NotImplementedException("Nessun TableEnumerator implementato in ZENMEFEN.Data disponibile per l'oggetto di tipo " & T.Name)
            End If
        End Function
    End Class
End Class
