' Helpers for SQL Server code that builds commands. They extract the message text from SQLCLR
' errors, turn dates, numbers, booleans and strings into literals for concatenated SQL, and create
' SqlParameter objects, optionally adding them to a command. SqlCommandLoadParams fills the
' parameters of a command from a DataRow by matching "@" plus each column name.
Imports System.Data.SqlClient

Namespace SQLUtils
Public Module SQLUtilsModule

    Public Function GetSQLCLRExceptionMessage(ByVal Ex As SqlException) As String
        Return GetSQLCLRExceptionMessage(Ex.Message)
    End Function

    ''' <summary>
    ''' Takes the second line of the message and returns what follows its first ": ". For example,
    ''' an error line "System.Exception: Bad value" yields "Bad value". A message without a CRLF, or
    ''' whose second line has no ": " after position 0, is returned unchanged.
    ''' </summary>
    Public Function GetSQLCLRExceptionMessage(ByVal Message As String) As String
        Dim nn() As String
        Dim msg As String
        Dim ii As Integer

        msg = Message
        nn = Split(msg, vbNewLine)
        If nn.Length > 1 Then
            msg = nn(1)
            ii = msg.IndexOf(": ")
            If ii > 0 Then
                Return msg.Substring(ii + 2)
            Else
                Return Message
            End If
        Else
            Return Message
        End If
    End Function

#Region "Booleans, Numbers, Dates -> SQL ..."

    ''' <summary>
    ''' Ritorna una data pronta per essere inserita in una query SQL
    ''' </summary>
    Public Function SQLDate(ByVal vDate As Date) As String
        ' The time is formatted with dots and then switched to colons, so the culture's time
        ' separator cannot change it. The result is "yyyy-MM-dd HH:mm:ss", which matches CONVERT
        ' style 120. Milliseconds are dropped.
        Return "CONVERT(datetime,'" & vDate.ToString("yyyy-MM-dd HH.mm.ss").Replace(".", ":") & "',120)"
    End Function

    ''' <summary>
    ''' Ritorna un real pronto per essere inserito in una query SQL
    ''' </summary>
    Public Function SQLFloat(ByVal vFloat As Double) As String
        ' ToString uses the current culture, so a decimal comma becomes a point: 1.5 printed as
        ' "1,5" comes out "1.5".
        Return vFloat.ToString().Replace(",", ".")
    End Function

    ''' <summary>
    ''' Ritorna un booleano "sql style"
    ''' </summary>
    Public Function SQLBoolean(ByVal vBoolean As Boolean) As String
        Return IIf(vBoolean, "1", "0")
    End Function

#End Region

#Region "SQL Parameters Utilities ..."

    ''' <summary>
    ''' Overloads without a Value start the parameter at DBNull.Value.
    ''' </summary>
    Public Function NewSQLParam(ByVal Name As String, ByVal Direction As ParameterDirection, ByVal Type As SqlDbType) As SqlParameter
        Return NewSQLParam(Name, Direction, Type, DBNull.Value)
    End Function

    Public Function NewSQLParam(ByVal Name As String, ByVal Direction As ParameterDirection, ByVal Type As SqlDbType, ByVal Value As Object) As SqlParameter
        Return New SqlParameter(Name, Type) With {.Direction = Direction, .Value = Value}
    End Function

    Public Function NewSQLParam(ByVal Name As String, ByVal Direction As ParameterDirection, ByVal Type As SqlDbType, ByVal Size As Integer) As SqlParameter
        Return NewSQLParam(Name, Direction, Type, Size, DBNull.Value)
    End Function

    Public Function NewSQLParam(ByVal Name As String, ByVal Direction As ParameterDirection, ByVal Type As SqlDbType, ByVal Size As Integer, ByVal Value As Object) As SqlParameter
        Return New SqlParameter(Name, Type, Size) With {.Direction = Direction, .Value = Value}
    End Function

    ''' <summary>
    ''' The overloads taking a command add the new parameter to CMD.Parameters and also return it,
    ''' so the caller can set or read it later.
    ''' </summary>
    Public Function NewSQLParam(ByVal CMD As SqlCommand, ByVal Name As String, ByVal Direction As ParameterDirection, ByVal Type As SqlDbType) As SqlParameter
        Dim R As SqlParameter = NewSQLParam(Name, Direction, Type)
        CMD.Parameters.Add(R)
        Return R
    End Function

    Public Function NewSQLParam(ByVal CMD As SqlCommand, ByVal Name As String, ByVal Direction As ParameterDirection, ByVal Type As SqlDbType, ByVal Value As Object) As SqlParameter
        Dim R As SqlParameter = NewSQLParam(Name, Direction, Type, Value)
        CMD.Parameters.Add(R)
        Return R
    End Function

    Public Function NewSQLParam(ByVal CMD As SqlCommand, ByVal Name As String, ByVal Direction As ParameterDirection, ByVal Type As SqlDbType, ByVal Size As Integer) As SqlParameter
        Dim R As SqlParameter = NewSQLParam(Name, Direction, Type, Size)
        CMD.Parameters.Add(R)
        Return R
    End Function

    Public Function NewSQLParam(ByVal CMD As SqlCommand, ByVal Name As String, ByVal Direction As ParameterDirection, ByVal Type As SqlDbType, ByVal Size As Integer, ByVal Value As Object) As SqlParameter
        Dim R As SqlParameter = NewSQLParam(Name, Direction, Type, Size, Value)
        CMD.Parameters.Add(R)
        Return R
    End Function

    ''' <summary>
    ''' Columns without a matching "@" parameter are skipped, and parameters without a matching
    ''' column keep their values. DBNull values in the row are copied as they are.
    ''' </summary>
    Public Sub SqlCommandLoadParams(ByVal CMD As SqlCommand, ByVal DR As DataRow)
        Dim C As DataColumn
        Dim P As SqlParameter
        For Each C In DR.Table.Columns
            If CMD.Parameters.Contains("@" & C.ColumnName) Then P = CMD.Parameters("@" & C.ColumnName) Else P = Nothing
            If P IsNot Nothing Then P.Value = DR(C.ColumnName)
        Next
    End Sub

#End Region

#Region "Strings -> SQL  ..."

    ''' <summary>
    ''' Doubles every single quote, so "it's" becomes "it''s". The caller still adds the enclosing
    ''' quotes, and Value must not be Nothing.
    ''' </summary>
    Public Function SQLStringEncode(ByVal Value As String) As String
        Return Value.Replace("'", "''")
    End Function

#End Region


End Module
End Namespace
