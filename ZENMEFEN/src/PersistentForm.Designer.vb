Partial Class PersistentForm
    Inherits Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not Me.DesignMode AndAlso Not PersistentInfoSaved Then SaveInfo()

        MyBase.Dispose(disposing)
    End Sub

End Class
