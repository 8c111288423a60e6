Partial Class PersistentForm
    Inherits Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Me.DesignMode Then Exit Sub
        If Not PersistentInfoSaved Then SaveInfo()

        MyBase.Dispose(disposing)
    End Sub

End Class
