Imports System.ComponentModel

Public Class PinDialog

    ''' <summary>
    ''' TermName fills the {0} placeholder set in the designer. A DefaultPin below 0 leaves the
    ''' field empty, and ShowPin False keeps the input masked.
    ''' </summary>
    Public Sub New(TermName As String, Optional DefaultPin As Integer = -1, Optional ShowPin As Boolean = False)

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        'Compila il titolo
        TitleLabel.Text = String.Format(TitleLabel.Text, TermName)

        'Verifica se mettere il PIN di default
        If DefaultPin > -1 Then
            PinTextbox.Text = DefaultPin.ToString
        End If

        'Verifica se mostrare il pin
        PinTextbox.UseSystemPasswordChar = Not ShowPin

    End Sub

    ''' <summary>
    ''' Annulla l'immissione del pin
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CancelBtn_Click(sender As Object, e As EventArgs) Handles CancelBtn.Click

        'Annulla la richiesta
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub

    ''' <summary>
    ''' Conclude l'immissione del pin, validando la form
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OKBtn_Click(sender As Object, e As EventArgs) Handles OKBtn.Click

        'Valida la form
        If Me.ValidateChildren() Then
            ' The result is set only when every validator passes, so a failed check leaves the
            ' dialog open with the error shown.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If

    End Sub

    ''' <summary>
    ''' Ritorna il pin selezionato
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SelectedPin As Integer
        Get

            'Converte il pin in formato numerico
            If IsNumeric(PinTextbox.Text.Trim) Then
                ' CInt rounds half to even, so "12.5" gives 12, and it throws for values beyond
                ' the Integer range.
                Return CInt(PinTextbox.Text.Trim)
            Else
                ' Non-numeric text also yields 0, which callers cannot tell apart from a PIN of 0.
                Return 0
            End If

        End Get
    End Property

    ''' <summary>
    ''' Conclude l'immissione del PIN quando viene premuto invio
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PinTextbox_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles PinTextbox.KeyDown

        'Gestisce alcuni tasti
        Select Case e.KeyCode
            ' Enter goes through OKBtn, so it runs the same validation as a click.
            Case Keys.Enter

                'Concludo lo stream
                e.Handled = True

                'Finisce la pressione
                OKBtn.PerformClick()


        End Select


    End Sub

    ''' <summary>
    ''' Verifica il pin immesso
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PinTextbox_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles PinTextbox.Validating

        'Verifica numericità e nullità
        If PinTextbox.Text.Trim = "" Then

            'Campo non valorizzato
            e.Cancel = True
            ErrorProvider.SetError(PinTextbox, "Inserisci il PIN")
            PinTextbox.SelectAll()
            PinTextbox.Focus()
            Exit Sub

        ElseIf Not IsNumeric(PinTextbox.Text.Trim) OrElse Not FitsInteger(PinTextbox.Text.Trim) Then

            'Valore non numerico
            e.Cancel = True
            ' IsNumeric also accepts forms like "-3" or "1.5", so they pass this check.
            ErrorProvider.SetError(PinTextbox, "Il pin può essere solo numerico!")
            PinTextbox.SelectAll()
            PinTextbox.Focus()
            Exit Sub

        End If

        'Rimuove eventuali errori
        ErrorProvider.SetError(PinTextbox, Nothing)


    End Sub

    ''' <summary>
    ''' Indica se il testo numerico rientra nell'intervallo Integer
    ''' </summary>
    Private Function FitsInteger(Text As String) As Boolean
        Try
            Dim Value As Integer = CInt(Text)
            Return True
        Catch ex As OverflowException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Focus returns to the PIN field each time the form is activated.
    ''' </summary>
    Private Sub PinDialog_Activated(sender As Object, e As EventArgs) Handles Me.Activated

        'Focheggia il pin
        PinTextbox.Focus()

    End Sub

End Class
