' Plugs the Oracle-specific extended dialog part into the shared connector dialog base through an
' overridden factory method.
Imports ZENMEFEN.Data.Com.Native
Imports ZENMEFEN.Foundation
Imports ZENMEFEN.Foundation.Native

Namespace WinForms
Public Class OracleConnectorDialog : Inherits ConnectorDialogBase

    ''' <summary>
    ''' Builds a new OracleConnectorDialogEx on every call, with no caching here.
    ''' </summary>
    Friend Overrides Function OnCreateDialogEx() As ConnectorDialogExBase
        Return New OracleConnectorDialogEx
    End Function

End Class

End Namespace
