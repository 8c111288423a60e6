' Provides a static replacement for MessageBox.Show. The shorter overloads fill in defaults
' (caption, OK button, information icon, first default button, no owner) and all of them funnel
' into the six-argument overload. That overload shows the standard box unless
' Options.pTouchFriendlyInterface is set, in which case it shows a _TouchMessageBox2 dialog
' instead. The private constructor prevents creating instances.
Imports System.Windows.Forms

Public Class MessageBox2
    ' Private
    Private Sub New()

    End Sub
    Private Shared pOpacity As Single = 0.75
    '
    ' Proprietà
    '
    Public Shared Property Opacity() As Single
        Get
            Return pOpacity
        End Get
        Set(ByVal value As Single)
            pOpacity = value
        End Set
    End Property
    '
    ' Metodi statici
    '
    Public Shared Function Show(ByVal Owner As Form, ByVal Text As String) As DialogResult
        Return MessageBox2.Show(Owner, Text, "Messaggio dall'applicazione")
    End Function

    Public Shared Function Show(ByVal Owner As Form, ByVal Text As String, ByVal Caption As String) As DialogResult
        Return MessageBox2.Show(Owner, Text, Caption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Function

    Public Shared Function Show(ByVal Owner As Form, ByVal Text As String, ByVal Caption As String, _
    ByVal Buttons As MessageBoxButtons, ByVal Icon As MessageBoxIcon) As DialogResult
        Return MessageBox2.Show(Owner, Text, Caption, Buttons, Icon, MessageBoxDefaultButton.Button1)
    End Function

    Public Shared Function Show(ByVal Owner As Form, ByVal Text As String, ByVal Caption As String, ByVal Buttons As MessageBoxButtons, ByVal Icon As MessageBoxIcon, ByVal DefaultButton As MessageBoxDefaultButton) As DialogResult
        If Not Options.pTouchFriendlyInterface Then
            Return MessageBox.Show(Owner, Text, Caption, Buttons, Icon, DefaultButton)
        End If
        ' Using disposes the dialog once ShowDialog returns; its result is passed straight back to
        ' the caller.
        Using Dialog As New _TouchMessageBox2()
            Dialog.DlgButtons = Buttons
            Dialog.DlgDefaultButton = DefaultButton
            Dialog.DlgIcon = Icon
            Dialog.DlgTitle = Caption
            Dialog.DlgText = Text
            ' PrepareDialog runs after all Dlg properties are set and before ShowDialog, and it
            ' receives the same owner, which may be Nothing.
            Dialog.PrepareDialog(Owner)
            Return Dialog.ShowDialog(Owner)
        End Using
    End Function

    Public Shared Function Show(ByVal Text As String) As DialogResult
        ' The typed Nothing selects the overload that takes an owner Form, so the message is shown
        ' without an owner.
        Return MessageBox2.Show(DirectCast(Nothing, Form), Text, "Messaggio dall'applicazione")
    End Function

    Public Shared Function Show(ByVal Text As String, ByVal Caption As String) As DialogResult
        Return MessageBox2.Show(DirectCast(Nothing, Form), Text, Caption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Function

    Public Shared Function Show(ByVal Text As String, ByVal Caption As String, ByVal Buttons As MessageBoxButtons, ByVal Icon As MessageBoxIcon) As DialogResult
        Return MessageBox2.Show(DirectCast(Nothing, Form), Text, Caption, Buttons, Icon, MessageBoxDefaultButton.Button1)
    End Function

    Public Shared Function Show(ByVal Text As String, ByVal Caption As String, ByVal Buttons As MessageBoxButtons, ByVal Icon As MessageBoxIcon, ByVal DefaultButton As MessageBoxDefaultButton) As DialogResult
        Return MessageBox2.Show(DirectCast(Nothing, Form), Text, Caption, Buttons, Icon, DefaultButton)
    End Function
End Class
