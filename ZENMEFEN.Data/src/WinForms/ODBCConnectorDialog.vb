' Connector dialog whose only customization is the extended dialog it creates.
Namespace WinForms
    Public Class ODBCConnectorDialog
        Inherits ConnectorDialogBase

        Friend Overrides Function OnCreateDialogEx() As ConnectorDialogExBase
            ' Each call builds a new ODBCConnectorDialogEx instance.
            Return New ODBCConnectorDialogEx()
        End Function
    End Class
End Namespace
