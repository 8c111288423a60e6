' Static lookup that maps a DataProviderEnum value to its connector dialog, its connector control
' and a display name. IsConnectorImplemented gates both factory properties: MSOracle, SunOracle,
' SQLite, SQLServer and ODBC pass, and the two Oracle variants share one Oracle dialog.
' ProviderDescription prefers the installed provider's own description and falls back to fixed
' names. GetProvidersList pairs every enum value except Custom with that name. The private
' constructor keeps the class from being instantiated.
Imports ZENMEFEN.Data.WinForms

Namespace WinForms
Public Class Connectors
    ''' <summary>
    ''' Verifica se esiste un connector implementato per il prodotto specificato
    ''' </summary>
    Public Shared ReadOnly Property IsConnectorImplemented(ByVal Provider As DataMaster.DataProviderEnum) As Boolean
        Get
            Select Case Provider
                ' Supporting a new provider means adding it here and to the Select blocks in both
                ' factory properties.
                Case DataMaster.DataProviderEnum.MSOracle, _
                    DataMaster.DataProviderEnum.SQLite, _
                    DataMaster.DataProviderEnum.SQLServer, _
                    DataMaster.DataProviderEnum.SunOracle, _
                    DataMaster.DataProviderEnum.ODBC

                    Return True

                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public Shared ReadOnly Property GetConnectorDialog(ByVal Provider As DataMaster.DataProviderEnum) As ConnectorDialogBase
        Get
            ' Unsupported providers are rejected before the Select, so its Case Else is reached
            ' only if this check and the cases below disagree.
            If Not IsConnectorImplemented(Provider) Then Throw New NotImplementedException("La finestra di dialogo per il provider " & Provider.ToString() & " non è implementata")
            Select Case Provider
                Case DataMaster.DataProviderEnum.MSOracle, DataMaster.DataProviderEnum.SunOracle
                    ' Each call returns a new dialog, which the caller owns and should dispose.
                    Return New OracleConnectorDialog

                Case DataMaster.DataProviderEnum.SQLite
                    Return New SQLiteConnectorDialog


                Case DataMaster.DataProviderEnum.SQLServer
                    Return New SQLConnectorDialog

                Case DataMaster.DataProviderEnum.ODBC
                    Return New ODBCConnectorDialog

                Case Else
                    Throw New NotImplementedException("La finestra di dialogo per il provider " & Provider.ToString() & " non è gestita")
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Both Oracle variants return OracleConnector, and each call creates a new control.
    ''' </summary>
    Public Shared ReadOnly Property GetConnectorControl(ByVal Provider As DataMaster.DataProviderEnum) As ConnectorControlBase
        Get
            If Not IsConnectorImplemented(Provider) Then Throw New NotImplementedException("La finestra di dialogo per il provider " & Provider.ToString() & " non è implementata")
            Select Case Provider
                Case DataMaster.DataProviderEnum.MSOracle
                    Return New OracleConnector

                Case DataMaster.DataProviderEnum.SQLite
                    Return New SQLiteConnector

                Case DataMaster.DataProviderEnum.SQLServer
                    Return New SQLConnector

                Case DataMaster.DataProviderEnum.SunOracle
                    Return New OracleConnector

                Case DataMaster.DataProviderEnum.ODBC
                    Return New ODBCConnector

                Case Else
                    Throw New NotImplementedException("La finestra di dialogo per il provider " & Provider.ToString() & " non è gestita")
            End Select
        End Get
    End Property


    Public Shared ReadOnly Property ProviderDescription(ByVal Provider As DataMaster.DataProviderEnum) As String
        Get
            Dim desc As String = Nothing
            ' The installed provider's description takes precedence. A missing provider and a
            ' provider without a description both fall back to the fixed names.
            Dim pv As ProviderInfo = DataMaster.GetInstalledProvider(Provider)
            If Not pv Is Nothing Then
                desc = pv.Description
            End If

            ' Only Nothing triggers the fallback, so an empty description from an installed
            ' provider is returned as is.
            If desc Is Nothing Then
                Select Case Provider
                    Case DataMaster.DataProviderEnum.MSOracle
                        Return "Oracle [Microsoft]"
                    Case DataMaster.DataProviderEnum.SunOracle
                        Return "Oracle [Sun]"
                    Case DataMaster.DataProviderEnum.ODBC
                        Return "ODBC [Microsoft]"
                    Case DataMaster.DataProviderEnum.OLEDB
                        Return "Ole DB [Microsoft]"
                    Case DataMaster.DataProviderEnum.SQLite
                        Return "SQLite [phxSoftware]"
                    Case DataMaster.DataProviderEnum.SQLServer
                        Return "SQL Server [Microsoft]"
                    Case DataMaster.DataProviderEnum.MySQL
                        Return "MySQL [MySQL AB]"
                    Case DataMaster.DataProviderEnum.SQLServerCE
                        Return "SQLServerCE [Microsoft]"
                    Case Else
                        ' Values with no fixed name fall through to a generic label, for example
                        ' Custom gives "Provider Custom".
                        desc = "Provider " & Provider.ToString
                End Select
            End If
            Return desc
        End Get
    End Property

    ''' <summary>
    ''' Elenco di tutti i provider implementati
    ''' </summary>
    Public Shared Function GetProvidersList() As IDText(Of DataMaster.DataProviderEnum)()
        Dim li As New List(Of IDText(Of DataMaster.DataProviderEnum))

        ' Enum.GetValues yields one entry per named member, so aliases sharing a value would
        ' repeat; Distinct keeps one of each.
        For Each item As DataMaster.DataProviderEnum In [Enum].GetValues(GetType(DataMaster.DataProviderEnum)).Cast(Of DataMaster.DataProviderEnum).Distinct
            ' The list also includes providers without a connector, such as OLEDB and MySQL, so
            ' callers must check IsConnectorImplemented before asking for a dialog or control.
            If item <> DataMaster.DataProviderEnum.Custom Then
                li.Add(New IDText(Of DataMaster.DataProviderEnum)(item, ProviderDescription(item)))
            End If
        Next
        Return li.ToArray()
    End Function

    Private Sub New()

    End Sub
End Class

End Namespace
