''' <summary>
''' Builds and validates connection strings for SQL Server CE database files, which take a data
''' source and an optional password but no user ID. Instances come either from FromConnectionString,
''' which splits an existing string on ";" and "=", or from the DataSource/Password constructor, and
''' both end in AssertValidation, whose check here is the OnValidate override requiring a "Data
''' Source" key. OnGetConnectionString rebuilds the string from the stored parameters and appends
''' the password, clear or encrypted, followed by Encrypt Database=True.
''' </summary>
Public Class SQLServerCEConnectionStringBuilder
    Inherits ConnectionStringBuilder


#Region "Fields Names"
    Protected Sub New()
        ' No user-ID key is set for this provider, and the password parameter is kept under the
        ' key "Password".
        UserIDFieldName = Nothing
        PasswordFieldName = "Password"
    End Sub
    Public Shared Function FromConnectionString(ByVal ConnectionString As String) As SQLServerCEConnectionStringBuilder
        Dim c As New SQLServerCEConnectionStringBuilder

        ' Parsing runs before validation, so a string without a Data Source entry fails at this
        ' point rather than when the string is later rebuilt.
        c.SplitConnectionString(ConnectionString, ";", "=")
        c.AssertValidation()
        Return c
    End Function
#End Region

    ''' <summary>
    ''' Utilizzare DBMRU.GetProviderObject(ConnectionString als costruttore
    ''' </summary>
    Public Sub New( _
                  ByVal DataSource As String, _
                  Optional ByVal Password As String = "")
        Me.New()
        Me.DataSource = DataSource
        Me.Password = Password

        Me.AssertValidation()
    End Sub


    Protected Overrides Function OnValidate() As String
        ' Only the presence of the key is checked, so an empty data source still passes.
        If Not Params.ContainsKey("Data Source") Then
            Return "Il parametro ""Data Source"" che specifica il nome o percorso del file non è stato specificato!"
        End If

        Return ""
    End Function

    Protected Overrides Function OnGetConnectionString(ByVal EncryptedPassword As Boolean) As String
        Dim c As New System.Text.StringBuilder

        'Il parametro Encrypt Database non è supportato
        If Params.ContainsKey("Password") AndAlso Params.ContainsKey("Encrypt Database") Then
            ' This changes the stored parameters, not just the output, so the flag is not merged
            ' twice. It is written again below whenever a password is present.
            Params.Remove("Encrypt Database")
        End If

        Me.AssertValidation()
        ' The password is appended separately below so that it can be written in clear or
        ' encrypted form.
        c.Append(Me.MergeConnectionString(";", "=", "Password"))

        'Gestione della password
        If Params.ContainsKey("Password") Then
            ' The separator is added only when something precedes it, so a string holding just the
            ' password does not start with ";".
            If c.Length > 0 Then
                c.Append(";")
            End If
            If EncryptedPassword Then
                c.Append("Password=" & Me.GetEncryptedPassword)
            Else
                c.Append("Password=" & Me.GetClearPassword)
            End If
            c.Append(";Encrypt Database=True")
        End If

        Return c.ToString
    End Function


    Public Property DataSource() As String
        Get
            Return GetParam("Data Source", "")
        End Get
        Set(ByVal value As String)
            SetParam("Data Source", value)
        End Set
    End Property

    ''' <summary>
    ''' SQLCE non ha la UserID 
    ''' </summary>
    Private Property UserID() As String
        Get
            Throw New NotImplementedException
        End Get
        Set(ByVal value As String)
            Throw New NotImplementedException
        End Set
    End Property


End Class
