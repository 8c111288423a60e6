''' <summary>
''' Declares a class visible only inside its assembly, with an empty body.
''' </summary>
Friend Class SQLConnectorDialogEx

End Class
