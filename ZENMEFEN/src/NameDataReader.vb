Imports System.Data

''' <summary>
''' Implements functions to read values from a IDataReader
''' using field names instead of field numbers
''' </summary>
Public Class NameDataReader
    ''' <summary>
    ''' This class only keeps a reference to the reader. It does not advance, close or dispose
    ''' it, so the caller stays in charge of Read and cleanup.
    ''' </summary>
    Private pDataReader As IDataReader

    ''' <summary>
    ''' __INTERNAL__ Create a NameDataReader based on 1 IDataReader
    ''' </summary>
    ''' <param name="DataReader">An IDataReader with the data</param>
    ''' <remarks>__INTERNAL__</remarks>
    Sub New(ByRef DataReader As IDataReader)
        ' ByRef is never used to write back; only the reference is stored.
        pDataReader = DataReader
    End Sub

    ''' <summary>
    ''' Restituisce il DataReader originale, passato nel costruttore
    ''' </summary>
    ReadOnly Property DataReader() As IDataReader
        Get
            Return pDataReader
        End Get
    End Property


    ''' <summary>
    ''' Gets the information of the column called name as a Boolean.
    ''' </summary>
    ''' <param name="Name">The name of the field to find.</param>
    ''' <returns>The value of the column.</returns>
    ''' <remarks>
    ''' This method returns true if the value of the specified column is true;
    ''' otherwise it returns false.
    ''' This method gets the column ordinal using the GetOrdinal(name) method of the 
    ''' base class.
    ''' </remarks>
    Function [GetBoolean](ByVal Name As String) As Boolean

        ' The Object from Item is converted with Visual Basic rules. A NULL column makes this
        ' throw InvalidCastException, and a value of another type is converted when possible,
        ' such as the string "True".
        Return Me.pDataReader.Item(Name)

    End Function

    ''' <summary>
    ''' Gets the information of the column called name as an unsigned byte. 
    ''' </summary>
    ''' <param name="Name">The name of the field to find.</param>
    ''' <returns>The value of the column.</returns>
    ''' <remarks>
    ''' This method gets the column ordinal using the GetOrdinal(name) method of the 
    ''' base class.
    ''' </remarks>
    Function [GetByte](ByVal Name As String) As Byte

        Return Me.pDataReader.Item(Name)

    End Function

    ''' <summary>
    ''' Reads a stream of bytes from the specified column, starting at location indicated
    ''' by dataIndex, into the buffer, starting at the location indicated by bufferIndex.
    ''' </summary>
    ''' <param name="Name">The name of the field to find.</param>
    ''' <param name="fieldOffset">The index within the field from which to begin the read 
    ''' operation.</param>
    ''' <param name="buffer">The buffer into which to read the stream of bytes.</param>
    ''' <param name="bufferoffset">The index for buffer to begin the read operation.</param>
    ''' <param name="length">The number of bytes to read.</param>
    ''' <returns>The actual number of bytes read.</returns>
    ''' <remarks>
    ''' This method gets the column ordinal using the GetOrdinal(name) method of the 
    ''' base class.
    ''' </remarks>
    Function [GetBytes](ByVal Name As String, ByVal fieldOffset As Long, ByVal buffer() As Byte, ByVal bufferoffset As Integer, _
     ByVal length As Integer) As Long

        ' Typed provider call with no conversion, so buffer, offsets and NULL handling follow
        ' the underlying reader.
        Return Me.pDataReader.GetBytes(Me.pDataReader.GetOrdinal(Name), fieldOffset, buffer, bufferoffset, length)

    End Function

    ''' <summary>
    ''' Gets the information of the column called name as a character.
    ''' </summary>
    ''' <param name="Name">The name of the field to find.</param>
    ''' <returns>The value of the column.</returns>
    ''' <remarks>
    ''' This method gets the column ordinal using the GetOrdinal(name) method of the 
    ''' base class.
    ''' </remarks>
    Function GetChar(ByVal Name As String) As Char

        ' A string column converts to its first character, so "abc" gives "a".
        Return Me.pDataReader.Item(Name)

    End Function

    ''' <summary>
    ''' Reads a stream of characters from the specified column, starting at location 
    ''' indicated by dataIndex, into the buffer, starting at the location indicated by bufferIndex.
    ''' </summary>
    ''' <param name="Name">The name of the field to find.</param>
    ''' <param name="fieldoffset">The index within the row from which to begin the read 
    ''' operation.</param>
    ''' <param name="buffer">The buffer into which to read the stream of bytes.</param>
    ''' <param name="bufferoffset">The index for buffer to begin the read operation.</param>
    ''' <param name="length">The number of bytes to read.</param>
    ''' <returns>The actual number of characters read.</returns>
    ''' <remarks>
    ''' This method gets the column ordinal using the GetOrdinal(name) method of the 
    ''' base class.
    ''' </remarks>
    Function GetChars(ByVal Name As String, ByVal fieldoffset As Long, ByVal buffer() As Char, ByVal bufferoffset As Integer, ByVal length As Integer) As Long

        Return Me.pDataReader.GetChars(Me.pDataReader.GetOrdinal(Name), fieldoffset, buffer, bufferoffset, length)

    End Function

    ''' <summary>
    ''' Returns an IDataReader for the column called name. 
    ''' </summary>
    ''' <param name="Name">The name of the field to find.</param>
    ''' <returns>An IDataReader.</returns>
    ''' <remarks>
    ''' This method returns an IDataReader for the column called name. 
    ''' This method does not access the column like the overloaded Item methods do.
    ''' This method is useful for reading hierarchical data using ADO.NET seamlessly.
    ''' This method is different from other ADO.NET classes that return hierarchical
    ''' result sets. For example, SqlClient.SqlDataReader returns a new 
    ''' SqlClient.SqlDataReader. However, since this ADO.NET data provider is
    ''' forward-only, we return the same SqlDataReader itself, positioned over the ordinal 
    ''' indicated by name.
    ''' </remarks>
    Function GetData(ByVal Name As String) As IDataReader

        Return Me.pDataReader.GetData(Me.pDataReader.GetOrdinal(Name))

    End Function


    ''' <summary>
    ''' Gets the data type information for the specified field.
    ''' </summary>
    ''' <param name="Name">The full type used in the data provider.</param>
    ''' <returns>The string that contains the data type name.</returns>
    ''' <remarks>This method returns null if there is no value for the data type.</remarks>
    Function GetDataTypeName(ByVal Name As String) As String

        Return Me.pDataReader.GetDataTypeName(Me.pDataReader.GetOrdinal(Name))

    End Function

    ''' <summary>
    ''' Gets the information the column called name as a DateTime object.
    ''' </summary>
    ''' <param name="Name">The name of the field to find.</param>
    ''' <returns>The value of the column.</returns>
    ''' <remarks>
    ''' This method gets the column ordinal using the GetOrdinal(name) method of the 
    ''' base class.
    ''' </remarks>
    Function GetDateTime(ByVal Name As String) As DateTime

        ' NULL maps to 1900-01-01 instead of throwing, and GetTimeSpan treats that date as
        ' zero. A real 1900-01-01 value therefore cannot be told apart from NULL here.
        If Not Me.IsDBNull(Name) Then
            Return Me.pDataReader.Item(Name)
        Else
            Return New Date(1900, 1, 1)
        End If

    End Function

    ''' <summary>
    ''' Gets the information the column called name as a DateTime object.
    ''' </summary>
    ''' <param name="Name">The name of the field to find.</param>
    ''' <returns>The value of the column.</returns>
    ''' <remarks>
    ''' This method gets the column ordinal using the GetOrdinal(name) method of the 
    ''' base class.
    ''' </remarks>
    Function GetTimeSpan(ByVal Name As String) As TimeSpan

        ' The column holds a time as an offset from 1900-01-01. For example, 1900-01-01 02:30
        ' gives 2 hours 30 minutes, and any time on 1900-01-02 gives more than one day.
        If Me.IsDBNull(Name) Then
            Return New TimeSpan(0)
        Else
            Return Me.GetDateTime(Name).Subtract(New Date(1900, 1, 1))
        End If

    End Function

    ''' <summary>
    ''' Gets the information the column called name as a DateTime object.
    ''' </summary>
    ''' <param name="Name">The name of the field to find.</param>
    ''' <param name="FinalDate">The final date of the span.</param>
    ''' <returns>The value of the column.</returns>
    ''' <remarks>
    ''' This method gets the column ordinal using the GetOrdinal(name) method of the 
    ''' base class.
    ''' </remarks>
    Function GetTimeSpan(ByVal Name As String, ByVal FinalDate As DateTime) As TimeSpan

        ' NULL gives zero rather than FinalDate minus 1900-01-01. With FinalDate at 2:00 PM
        ' and a column of 11:30 AM on the same day, the result is 2 hours 30 minutes. A column
        ' after FinalDate gives a negative span.
        If Me.IsDBNull(Name) Then
            Return New TimeSpan(0)
        Else
            Return FinalDate.Subtract(Me.GetDateTime(Name))
        End If

    End Function

    ''' <summary>
    ''' Gets the value of the column called name as a Decimal object.
    ''' </summary>
    ''' <param name="Name">The name of the field to find.</param>
    ''' <returns>The value of the column as a decimal.</returns>
    ''' <remarks>
    ''' This method gets the column ordinal using the GetOrdinal(name) method of the 
    ''' base class.
    ''' </remarks>
    Function GetDecimal(ByVal Name As String) As Decimal

        Return Me.pDataReader.Item(Name)

    End Function

    ''' <summary>
    ''' Gets the value of the column called name as a double-precision floating point number.
    ''' </summary>
    ''' <param name="Name">The name of the field to find.</param>
    ''' <returns>The value of the column.</returns>
    ''' <remarks>
    ''' This method gets the column ordinal using the GetOrdinal(name) method of the 
    ''' base class.
    ''' </remarks>
    Function GetDouble(ByVal Name As String) As Double

        Return Me.pDataReader.Item(Name)

    End Function

    ''' <summary>
    ''' Gets the data type of the column called name.
    ''' </summary>
    ''' <param name="Name">The name of the field to find.</param>
    ''' <returns>The data type of the column.</returns>
    ''' <remarks>
    ''' This method gets the column ordinal using the GetOrdinal(name) method of the 
    ''' base class.
    ''' </remarks>
    Function GetFieldType(ByVal Name As String) As System.Type

        Return Me.pDataReader.GetFieldType(Me.pDataReader.GetOrdinal(Name))

    End Function

    ''' <summary>
    ''' Gets the value of the column called name as a single-precision floating point number.
    ''' </summary>
    ''' <param name="Name">The name of the field to find.</param>
    ''' <returns>The value of the column.</returns>
    ''' <remarks>
    ''' This method gets the column ordinal using the GetOrdinal(name) method of the 
    ''' base class.
    ''' </remarks>
    Function GetFloat(ByVal Name As String) As Single

        ' A Double column converts to Single and loses precision past about seven significant
        ' digits.
        Return Me.pDataReader.Item(Name)

    End Function

    ''' <summary>
    ''' Returns the GUID value of the column called name.
    ''' </summary>
    ''' <param name="Name">The name of the field to find.</param>
    ''' <returns>The value of the column.</returns>
    ''' <remarks>
    ''' This method gets the column ordinal using the GetOrdinal(name) method of the 
    ''' base class.
    ''' </remarks>
    Function GetGuid(ByVal Name As String) As System.Guid

        Return Me.pDataReader.GetGuid(Me.pDataReader.GetOrdinal(Name))

    End Function

    ''' <summary>
    ''' Gets the information the column called name as a 16-bit signed integer.
    ''' </summary>
    ''' <param name="Name">The name of the field to find.</param>
    ''' <returns>The value of the column.</returns>
    ''' <remarks>
    ''' This method gets the column ordinal using the GetOrdinal(name) method of the 
    ''' base class.
    ''' </remarks>
    Function GetInt16(ByVal Name As String) As Short

        Return Me.pDataReader.Item(Name)

    End Function

    ''' <summary>
    ''' Gets the information the column called name as a 32-bit signed integer.
    ''' </summary>
    ''' <param name="Name">The name of the field to find.</param>
    ''' <returns>The value of the column.</returns>
    ''' <remarks>
    ''' This method gets the column ordinal using the GetOrdinal(name) method of the 
    ''' base class.
    ''' </remarks>
    Function GetInt32(ByVal Name As String) As Integer

        ' Conversion rounds to even, so a Decimal 2.5 read here gives 2 and 3.5 gives 4. A
        ' NULL column throws InvalidCastException.
        Return Me.pDataReader.Item(Name)

    End Function

    ''' <summary>
    ''' Returns the value of the column called name as a 64-bit signed integer.
    ''' </summary>
    ''' <param name="Name">The name of the field to find.</param>
    ''' <returns>The value of the column.</returns>
    ''' <remarks>
    ''' This method gets the column ordinal using the GetOrdinal(name) method of the 
    ''' base class.
    ''' </remarks>
    Function GetInt64(ByVal Name As String) As Long

        Return Me.pDataReader.Item(Name)

    End Function

    ''' <summary>
    ''' Returns the name for the column called name.
    ''' </summary>
    ''' <param name="Name">The name of the field to find.</param>
    ''' <returns>The name of the column.</returns>
    ''' <remarks>
    ''' This method gets the column ordinal using the GetOrdinal(name) method of the 
    ''' base class.
    ''' </remarks>
    Function GetName(ByVal Name As String) As String

        ' Returns the name as the provider spells it, which can differ in case from Name when
        ' the provider matches names case-insensitively.
        Return Me.pDataReader.GetName(Me.pDataReader.GetOrdinal(Name))

    End Function

    ''' <summary>
    ''' Returns the value of the specified column in its native format given the column name.
    ''' </summary>
    ''' <param name="name">The name of the column.</param>
    ''' <returns>The value of the column.</returns>
    ''' <remarks>
    ''' This method gets the column ordinal using the GetOrdinal(name) method of the 
    ''' base class.
    ''' </remarks>
    Function GetOrdinal(ByVal name As String) As Integer

        Return Me.pDataReader.GetOrdinal(name)

    End Function

    ''' <summary>
    ''' Gets information the column called name as a string.
    ''' </summary>
    ''' <param name="Name">The name of the field to find.</param>
    ''' <returns>The value of the column.</returns>
    ''' <remarks>
    ''' This method gets the column ordinal using the GetOrdinal(name) method of the 
    ''' base class.
    ''' </remarks>
    Function GetString(ByVal Name As String) As String

        ' NULL and an empty string both come back as "", so call IsDBNull when the difference
        ' matters.
        If Not Me.IsDBNull(Name) Then
            Return Me.pDataReader.Item(Name)
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Gets the value of the column called name in its native format.
    ''' </summary>
    ''' <param name="Name">The name of the field to find.</param>
    ''' <returns>The value of the column.</returns>
    ''' <remarks>
    ''' This method gets the column ordinal using the GetOrdinal(name) method of the 
    ''' base class.
    ''' </remarks>
    Function GetValue(ByVal Name As String) As Object

        ' Unlike the Items properties, a NULL column comes back here as DBNull.Value, not
        ' Nothing.
        Return Me.pDataReader.Item(Name)

    End Function

    ''' <summary>
    ''' Indicates whether the specified column is set to null.
    ''' </summary>
    ''' <param name="Name">The name of the field to find.</param>
    ''' <returns>True if the specified field is set to null; otherwise, false.</returns>
    ''' <remarks>
    ''' This method gets the column ordinal using the GetOrdinal(name) method of the 
    ''' base class.
    ''' </remarks>
    Function IsDBNull(ByVal Name As String) As Boolean

        ' Every name-based member looks up the ordinal on each call. For many rows, get it
        ' once with GetOrdinal and read through Items(i).
        Return Me.pDataReader.IsDBNull(Me.pDataReader.GetOrdinal(Name))

    End Function

#Region "New Properties"
    ''' <summary>
    ''' Gets the value of the field requested by index.
    ''' </summary>
    ReadOnly Default Property [Items]( _
        ByVal i As Integer) As Object
        Get
            ' NULL is returned as Nothing, so a caller can test with IsNothing instead of
            ' comparing with DBNull.Value.
            If Not Me.pDataReader.IsDBNull(i) Then
                Return Me.pDataReader.Item(i)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Gets the value of the field requested by name.
    ''' </summary>
    ReadOnly Default Property [Items]( _
        ByVal name As String) As Object
        Get
            If Not Me.IsDBNull(name) Then
                Return Me.pDataReader.Item(name)
            Else
                Return Nothing
            End If
        End Get
    End Property
#End Region

End Class
