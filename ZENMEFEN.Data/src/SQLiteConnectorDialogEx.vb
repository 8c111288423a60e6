''' <summary>
''' Declares an empty friend class with no members, visible only inside this assembly.
''' </summary>
Friend Class SQLiteConnectorDialogEx

End Class
