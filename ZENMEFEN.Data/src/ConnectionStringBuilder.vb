''' <summary>
''' Base of the provider connection string builders: keeps the "key=value" pairs in Params
''' (keys ignore case) and leaves validation and the final string to the provider.
''' </summary>
Public MustInherit Class ConnectionStringBuilder
    Protected UserIDFieldName As String
    Protected PasswordFieldName As String
    Protected ReadOnly Params As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>Returns an error message, or an empty string when valid.</summary>
    Protected MustOverride Function OnValidate() As String
    Protected MustOverride Function OnGetConnectionString(ByVal EncryptedPassword As Boolean) As String

    Public Function GetConnectionString(Optional ByVal EncryptedPassword As Boolean = False) As String
        Return OnGetConnectionString(EncryptedPassword)
    End Function

    Public Overrides Function ToString() As String
        Return GetConnectionString(False)
    End Function

    ''' <summary>Throws ArgumentException with the message of OnValidate when it is not empty.</summary>
    Protected Sub AssertValidation()
        Dim Msg As String = OnValidate()
        If Msg <> "" Then Throw New ArgumentException(Msg)
    End Sub

    ''' <summary>Adds every pair of ConnectionString to Params; the key is split from its value at the first Equal.</summary>
    Protected Sub SplitConnectionString(ByVal ConnectionString As String, ByVal Separator As String, ByVal Equal As String)
        For Each Pair As String In ConnectionString.Split(New String() {Separator}, StringSplitOptions.RemoveEmptyEntries)
            Dim i As Integer = Pair.IndexOf(Equal)
            If i > 0 Then
                Params(Pair.Substring(0, i).Trim) = Pair.Substring(i + Equal.Length).Trim
            ElseIf Pair.Trim <> "" Then
                Throw New ArgumentException("Parametro della stringa di connessione non valido: " & Pair)
            End If
        Next
    End Sub

    ''' <summary>Joins the pairs of Params, leaving out the keys in Exclude.</summary>
    Protected Function MergeConnectionString(ByVal Separator As String, ByVal Equal As String, ByVal ParamArray Exclude() As String) As String
        Return String.Join(Separator, From P In Params
                                      Where Not Exclude.Contains(P.Key, StringComparer.OrdinalIgnoreCase)
                                      Select P.Key & Equal & P.Value)
    End Function

    Protected Function GetParam(ByVal Name As String, ByVal DefaultValue As String) As String
        Dim Value As String = Nothing
        If Params.TryGetValue(Name, Value) Then Return Value
        Return DefaultValue
    End Function

    ''' <summary>Nothing removes the parameter.</summary>
    Protected Sub SetParam(ByVal Name As String, ByVal Value As String)
        If Value Is Nothing Then
            Params.Remove(Name)
        Else
            Params(Name) = Value
        End If
    End Sub

    ''' <summary>The password in clear text, kept under PasswordFieldName.</summary>
    Public Property Password() As String
        Get
            Return GetParam(PasswordFieldName, "")
        End Get
        Set(ByVal value As String)
            SetParam(PasswordFieldName, value)
        End Set
    End Property

    Protected Function GetClearPassword() As String
        Return Password
    End Function

    Protected Function GetEncryptedPassword() As String
        Return Crypt.GetEncryptedString(Password, "PWS", True)
    End Function
End Class
