''' <summary>
''' Shows command-line help in RTF. It first looks for a resource named after the current culture's
''' two-letter language code (for example CommandLineArguments-it.rtf), then falls back to
''' CommandLineArguments.rtf, and throws ArgumentException if neither exists.
''' </summary>
Public Class ArgumentsDialog

    Private Sub ArgumentsDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = String.Format(My.Resources.Lang.CommandLineHelp_Title, Custom.SoftwareName)

        Dim ResName As String = String.Format("CommandLineArguments-{0}.rtf", System.Globalization.CultureInfo.CurrentCulture.TwoLetterISOLanguageName)
        Dim Message As String = GetResourceString(ResName, "ZENMEFEN.PELLERIACom")
        If Message Is Nothing Then
            'Carica versione generica
            ResName = "CommandLineArguments.rtf"
            Message = GetResourceString(ResName, "ZENMEFEN.PELLERIACom")


            If Message Is Nothing Then
                Throw New ArgumentException("Language specific and general resource not found: " & ResName)
            End If
        End If
        ' RTF escapes literal braces with a backslash, so the placeholder appears in the text as
        ' \{0\}.
        RichTextBox.Rtf = Message.Replace("\{0\}", Custom.SoftwareName)
        Me.Focus()
    End Sub
End Class
