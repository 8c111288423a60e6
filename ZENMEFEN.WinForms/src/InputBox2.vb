Public Class InputBox2
    Private Sub New()

    End Sub

    Public Overloads Shared Function Show(ByVal Owner As IWin32Window, ByVal Prompt As String, Optional ByVal Title As String = "", Optional ByVal DefaultResponse As String = "", Optional ByVal Options As InputBox2Options = InputBox2Options.None) As String
        Dim Dlg As IInputBox2 = Nothing

        Try
            'Crea il componente a seconda delle opzioni attive
            ' The standard InputBox can neither hide a password nor refuse characters, so any
            ' option takes the touch dialog, which honours them.
            If Global.ZENMEFEN.WinForms.Options.pTouchFriendlyInterface OrElse Options <> InputBox2Options.None Then
                Dlg = New _TouchInputBox
            Else
                ' The standard InputBox returns an empty string both on Cancel and on empty input,
                ' so both come back as Nothing.
                Dim Result As String = InputBox(Prompt, Title, DefaultResponse)
                ' Returns before the touch dialog is created, so Dlg stays Nothing and Finally
                ' skips Dispose.
                If Result = "" Then Return Nothing Else Return Result
            End If

            'Inizializza e visualizza
            Dlg.DlgPrompt = Prompt
            Dlg.DlgTitle = Title
            Dlg.DlgResult = DefaultResponse
            Dlg.DlgOptions = Options
            Dlg.PrepareDialog(Owner)
            ' Any result other than OK, Cancel included, returns Nothing rather than
            ' DefaultResponse.
            If Dlg.ShowDialog(Owner) = System.Windows.Forms.DialogResult.OK Then
                Return Dlg.DlgResult
            Else
                Return Nothing
            End If
        Finally
            If Dlg IsNot Nothing Then Dlg.Dispose()
        End Try
    End Function

    Public Overloads Shared Function Show(ByVal Prompt As String, Optional ByVal Title As String = "", Optional ByVal DefaultResponse As String = "", Optional ByVal Options As InputBox2Options = InputBox2Options.None) As String
        ' No owner window.
        Return Show(Nothing, Prompt, Title, DefaultResponse, Options)
    End Function
End Class
