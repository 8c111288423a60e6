Namespace Dialogs
Public Class TextDialog

    Public Sub New(ByVal TextToShow As String, ByVal Title As String)

        ' Chiamata richiesta da Progettazione Windows Form.
        Me.InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        Me.RichTextBox.Text = TextToShow
        Me.Text = Title

    End Sub

    ''' <summary>
    ''' Same as the two-argument constructor, but can also switch the text to a fixed-width font.
    ''' </summary>
    Public Sub New(ByVal TextToShow As String, ByVal Title As String, ByVal MonospaceFont As Boolean)

        ' Chiamata richiesta da Progettazione Windows Form.
        Me.InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        Me.RichTextBox.Text = TextToShow
        Me.Text = Title

        If MonospaceFont Then
            ' Only the font family changes; the point size comes from the designer font.
            Me.RichTextBox.Font = New Font("Courier New", Me.RichTextBox.Font.SizeInPoints)
        End If

    End Sub

End Class
End Namespace
