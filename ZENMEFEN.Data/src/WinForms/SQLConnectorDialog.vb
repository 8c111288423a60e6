' Connector dialog whose extended dialog is a new SQLConnectorDialogEx.
Namespace WinForms

Public Class SQLConnectorDialog
    Inherits ConnectorDialogBase

    Friend Overrides Function OnCreateDialogEx() As ConnectorDialogExBase
        Return New SQLConnectorDialogEx
    End Function
End Class
End Namespace
