''' <summary>
''' Text box with a browse button, written from what SQLFormField and SQLFormControl use: the button
''' raises Browse; [Readonly] is the text box's own ReadOnly.
''' </summary>
Public Class BrowsableTextbox
    Inherits TextBox

    Private WithEvents BrowseButton As New Button With {.Text = "...", .Dock = DockStyle.Right, .Width = 24, .Cursor = Cursors.Default}

    Public Event Browse(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New()
        Controls.Add(BrowseButton)
    End Sub

    Private Sub BrowseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BrowseButton.Click
        RaiseEvent Browse(Me, EventArgs.Empty)
    End Sub
End Class
