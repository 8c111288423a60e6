Imports System.Data.SqlClient

''' <summary>
''' Defines a custom attribute to specify the associated SqlDb field informations
''' </summary>
''' <remarks>This attribute is used only if you have the Database fields with different names from the object's properties or fields</remarks>
<AttributeUsage(AttributeTargets.Field Or AttributeTargets.Property, AllowMultiple:=False)>
Public Class DataFieldAttribute
    Inherits Attribute

    ''' <summary>
    ''' Name of the field in the database
    ''' </summary>
    Public Readonly Name As String

    ''' <summary>
    ''' Indicates if the field is optional and can raise an error if not exists in the query
    ''' </summary>
    Public ReadOnly [Optional] As Boolean

    ''' <summary>
    ''' Sets the Property/Field value to Null (or Nothing) when the Database value is equal to this value
    ''' </summary>
    Public ReadOnly ValueAsNull As Object

    ''' <summary>
    ''' Sets a value for the Database value when keeps a NULL or returns a DbNull value
    ''' </summary>
    Public ReadOnly NullValue As Object

    ''' <summary>
    ''' Creates a new instance of the <see cref="DataFieldAttribute " /> class.
    ''' </summary>
    Public Sub New(Optional ByVal Name As String = Nothing, _
                   Optional ByVal [Optional] As Boolean = True, _
                   Optional ByVal ValueAsNull As Object = Nothing, _
                   Optional ByVal NullValue As Object = Nothing)
        ' Optional defaults to True, so a bare attribute, like a missing one, lets an absent
        ' column be skipped silently.
        MyBase.New()
        Me.Name = Name
        Me.[Optional] = [Optional]
        Me.ValueAsNull = ValueAsNull
        Me.NullValue = NullValue
    End Sub
End Class

''' <summary>
''' Used in subclasses of <see cref="DataClass" /> to exclude fields or properties by the auto-filling
''' </summary>
<AttributeUsage(AttributeTargets.Field Or AttributeTargets.Property, AllowMultiple:=False)>
Public Class IgnoreFieldAttribute
    Inherits Attribute
End Class

''' <summary>
''' Represents a class with a structure similar to the one of a table in a database but with some extra features
''' </summary>
Public MustInherit Class DataClass

    ''' <summary>
    ''' Carica in un oggetto DestObj il contenuto della riga DR rileggendo i membri di DestObj in base ai campi della tabella
    ''' </summary>
    ''' <param name="DestObj">Oggetto da caricare.</param>
    ''' <param name="DR">Riga di origine nella qual verranno ricercati gli attributi descritti in DestObj.</param>
    Public Shared Sub LoadFromDataRow(ByVal DestObj As Object, ByVal DR As DataRow)
        Dim mbs As System.Reflection.MemberInfo()
        Dim Attr As DataFieldAttribute = Nothing
        Dim FieldName As String
        Dim Value As Object

        ' Takes public and non-public instance members. Methods, events and constructors come
        ' back too, but only properties and fields get assigned below.
        mbs = DestObj.GetType.GetMembers(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public)
        For Each Mb As System.Reflection.MemberInfo In mbs
            If Mb.ContainsAttribute(Of IgnoreFieldAttribute)(True) Then Continue For

            Value = Nothing
            ' A member without DataFieldAttribute is optional and matched by its own name.
            If Not Mb.TryGetAttribute(Of DataFieldAttribute)(True, Attr) Then Attr = New DataFieldAttribute(Nothing, True, Nothing, Nothing)
            ' Only a Nothing Name falls back to the member name.
            FieldName = If(Attr.Name, Mb.Name)

            If DR.Table.Columns.Contains(FieldName) Then
                'Value found
                Value = DR.Item(FieldName)
            ElseIf Not Attr.Optional Then
                'Value was not found
                Throw New ArgumentException( _
                           String.Format("The {0} field in the table was not found and it's not optional", FieldName))
            Else
                'Optional value not found: the member keeps its value
                Continue For
            End If

            If Not IsNull(Value) Then
                ' The comparison is late-bound Object equality. Example: ValueAsNull:=0 turns
                ' a stored 0 into Nothing. For a value-type member, that Nothing then raises
                ' the ArgumentException below.
                If Attr.ValueAsNull IsNot Nothing AndAlso Value = Attr.ValueAsNull Then Value = Nothing
            Else
                ' NullValue replaces a database null before the DBNull-to-Nothing step, so an
                ' explicit substitute wins.
                If Attr.NullValue IsNot Nothing Then Value = Attr.NullValue
            End If

            'Gestione DbNull
            If Value Is DBNull.Value Then Value = Nothing 'NOTA: assegno in questo modo a Nothing in quanto se ho passato il NullValue 
            'devo poter credere che sia voluto. In questo modo, seppur opzionale nella definizione del NullValue, mi salvo in caso di
            'errore di programmazione e conseguenti ArgumentException

            If Mb.MemberType = Reflection.MemberTypes.Property Then
                'Assegnamento di una proprietà
                Dim Property1 As System.Reflection.PropertyInfo = DirectCast(Mb, System.Reflection.PropertyInfo)
                ' Nothing is rejected for any value-type member, and Nullable(Of T) counts as
                ' a value type here. The exception names the column and the member type.
                If Value Is Nothing AndAlso Property1.PropertyType.IsValueType Then
                    'Sto cercando di assegnargli un valore nullo ti tipo valori
                    Throw New ArgumentException( _
                        String.Format("Il valore del campo {0} del record è nullo e non è quindi possibile assegnarlo ad una proprietà di tipo {1}", FieldName, Property1.PropertyType.Name))
                End If
                ' The third argument Nothing means the property is set without index
                ' arguments.
                Property1.SetValue(DestObj, Value, Nothing)
            ElseIf Mb.MemberType = Reflection.MemberTypes.Field Then
                'Assegnamento di un campo
                Dim Field As System.Reflection.FieldInfo = DirectCast(Mb, System.Reflection.FieldInfo)
                If Value Is Nothing AndAlso Field.FieldType.IsValueType Then
                    'Sto cercando di assegnargli un valore nullo ti tipo valori
                    Throw New ArgumentException( _
                        String.Format("Il valore del campo {0} del record è nullo e non è quindi possibile assegnarlo ad un campo di tipo {1}", FieldName, Field.FieldType.Name))
                End If
                Field.SetValue(DestObj, Value)
            End If
        Next

    End Sub

    ''' <summary>
    ''' The instance overload fills the members first and then calls OnDataLoad, so overrides
    ''' see the loaded values. The Shared overload never calls OnDataLoad.
    ''' </summary>
    Public Sub LoadFromDataRow(ByVal DR As DataRow)
        LoadFromDataRow(Me, DR)
        OnDataLoad(DR)
    End Sub

    ''' <summary>
    ''' Overrides this function in subclass to handle additional actions at the end of LoadFromDataRow function
    ''' </summary>
    ''' <param name="DR"></param>
    Protected Overridable Sub OnDataLoad(ByVal DR As DataRow)

    End Sub
End Class

Public Class ExecuteCommandExceptionEventArgs
    Inherits EventArgs

    Public Command As IDbCommand
    Public Exception As System.Exception

    Public Sub New(ByVal Command As IDbCommand, ByVal Exception As System.Exception)
        Me.Command = Command
        Me.Exception = Exception
    End Sub
End Class

Public Class ProviderInvariantNameEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Starts as "" rather than Nothing, so handlers can test it for emptiness.
    ''' </summary>
    Public ProviderInvariantName As String = ""
End Class

Public Class IDbCommandEventArgs
    Inherits EventArgs

    Public Command As IDbCommand

    Public Sub New(ByVal Command As IDbCommand)
        Me.Command = Command
    End Sub
End Class

Public Class DataConnectionCreationEventArgs
    Inherits EventArgs

    Public Connection As IDbConnection
End Class

Public Class DataAdapterCreationEventArgs
    Inherits EventArgs

    Public DataAdapter As IDbDataAdapter
End Class

Public Class ParamNameCreationEventArgs
    Inherits EventArgs

    Public Name As String
    Public ParamName As String

    ''' <summary>
    ''' Only Name is set here. ParamName stays Nothing unless assigned after construction.
    ''' </summary>
    Public Sub New(ByVal Name As String)
        Me.Name = Name
    End Sub
End Class

''' <summary>
''' Keeps the SqlConnection that timed out. The field is private and none of these members
''' expose it.
''' </summary>
Public Class DataConnectionTimeoutException
    Inherits System.Exception

    Private Connection As SqlConnection

    Public Sub New(ByVal Conn As SqlConnection)
        MyBase.New()
        Connection = Conn
    End Sub

    Public Sub New(ByVal Conn As SqlConnection, ByVal Message As String)
        MyBase.New(Message)
        Connection = Conn
    End Sub

    Public Sub New(ByVal Conn As SqlConnection, ByVal Message As String, ByVal InnerException As System.Exception)
        MyBase.New(Message, InnerException)
        Connection = Conn
    End Sub
End Class
