''' <summary>
''' Declares a class visible only inside its assembly, holding no state or behaviour.
''' </summary>
Friend Class OracleConnectorDialogEx

End Class
