''' <summary>
''' Classe con funzioni statiche di utilità per la visualizzazione di una eccezione
''' in modo standard. Non è possibile istanziare degli oggetti FriendlyException o form disponibili.
''' La visualizzazione dell'eccezione avviene su una finestra modal.
''' </summary>
Public Class FriendlyException
    ''' <summary>
    ''' A private constructor stops callers from creating instances, so the shared Show overloads
    ''' are the only way in.
    ''' </summary>
    Private Sub New()
    End Sub
    ''' <summary>
    ''' Each shorter overload fills in an empty description, the default title or no owner, and then
    ''' chains to the four-argument version.
    ''' </summary>
    Public Shared Function Show(ByVal ex As Exception) As System.Windows.Forms.DialogResult
        Return FriendlyException.Show(ex, "", "Errore durante l'operazione", Nothing)
    End Function
    Public Shared Function Show(ByVal ex As Exception, ByVal UserDescription As String) As System.Windows.Forms.DialogResult
        Return FriendlyException.Show(ex, UserDescription, "Errore durante l'operazione", Nothing)
    End Function
    Public Shared Function Show(ByVal ex As Exception, ByVal UserDescription As String, ByVal Title As String) As System.Windows.Forms.DialogResult
        Return FriendlyException.Show(ex, UserDescription, Title, Nothing)
    End Function
    Public Shared Function Show(ByVal ex As Exception, ByVal UserDescription As String, ByVal Title As String, ByVal Owner As IWin32Window) As System.Windows.Forms.DialogResult
        ' Using disposes the form when the dialog closes, on both Return paths.
        Using frm As New FriendlyExceptionForm
        ' A Nothing ex throws here, before any dialog is shown.
        frm.Message.Text = ex.Message
        ' Details gets the full text from SHA.ExceptionToString, and Message gets only the short
        ' message.
        frm.Details.Text = SHA.ExceptionToString(ex)
        frm.UserDescription.Text = UserDescription
        frm.Text = Title
        ' Without an owner the parameterless ShowDialog is used; otherwise the dialog is modal to
        ' Owner.
        If Owner Is Nothing Then
            Return frm.ShowDialog()
        End If
        Return frm.ShowDialog(Owner)
        End Using
    End Function
End Class

Friend Class FriendlyExceptionForm
    Private Sub btnDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDetails.Click
        ' The toggle depends on the caption text, which must match exactly, including the "&"
        ' accelerator; any other caption runs the collapse branch.
        If btnDetails.Text = "&mostra dettagli" Then
            Me.MaximumSize = New Size(1600, 1600)
            ' Expanding raises MaximumSize first so the extra 150 pixels are not clamped, then
            ' sets the minimum height to 226.
            Me.Height += 150
            Me.MinimumSize = New Size(Me.MinimumSize.Width, 226)
            If Details.Height > 142 Then Details.Height = 142
            Me.btnDetails.Text = "&nascondi dettagli"
            ' Runs after the form has grown and Details has been capped at 142, so the box sits 5
            ' pixels above the bottom of the client area.
            Me.Details.Top = Me.ClientSize.Height - Me.Details.Height - 5
        Else
            Me.MinimumSize = New Size(Me.MinimumSize.Width, 176)
            ' Setting the minimum and maximum heights both to 176 locks the collapsed form at that
            ' height.
            Me.MaximumSize = New Size(1600, 176)
            Me.Height = 176
            Me.btnDetails.Text = "&mostra dettagli"
        End If
    End Sub
End Class
