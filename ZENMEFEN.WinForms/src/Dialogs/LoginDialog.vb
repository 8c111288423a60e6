' Shows a modal login form and hands the credential check to the caller through an event. The
' caller creates LoginDialog with a software name and a flag for Windows authentication,
' subscribes to Authenticate, then calls ShowDialog. On OK the form packs the selected mode,
' username and password into AuthenticateEventArgs and raises the event through its parent. The
' handler sets Result, and optionally Message. True closes the form with OK; false shows an error
' and keeps it open. Disposing LoginDialog disposes the form it owns.
Imports System.ComponentModel

Namespace Dialogs

    Friend Class LoginDialogEx
        Inherits Form

        Private SoftwareName As String
        Private ParentCls As LoginDialog

#Region " Ctor & Dispose "

        Public Sub New(ByVal ParentCls As LoginDialog, ByVal SoftwareName As String, ByVal AllowWindowsAuthentication As Boolean)
            InitializeComponent()
            Me.ParentCls = ParentCls

            Me.SoftwareName = SoftwareName
            ' Any {0} placeholder in the designer text of the subtitle receives the software name.
            SubtitleBarLabel.Text = String.Format(SubtitleBarLabel.Text, SoftwareName)
            Me.Text = SoftwareName & " - Login"

            ' Without Windows authentication the mode is forced to username/password and the mode
            ' controls are hidden. The fields move up 16 pixels to close the gap, so a label at
            ' Top 80 ends at 64.
            If (AllowWindowsAuthentication = False) Then
                UserPassAuthRadioButton.Checked = True

                AuthTypeLabel.Visible = False
                WindowsAuthRadioButton.Visible = False
                UserPassAuthRadioButton.Visible = False

                UsernameLabel.Top = UsernameLabel.Top - 16
                UsernameTextBox.Top = UsernameTextBox.Top - 16

                PasswordLabel.Top = PasswordLabel.Top - 16
                PasswordTextBox.Top = PasswordTextBox.Top - 16

                UsernameTextBox.Focus()
            End If
        End Sub

#End Region

#Region " Auth Type handling "

        ''' <summary>
        ''' Both radio buttons share this handler, so one switch raises it twice, and each call acts
        ''' on the current state. Windows mode fills the username from the current thread principal,
        ''' locks both fields and empties the password.
        ''' </summary>
        Private Sub AuthRadioButtons_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles WindowsAuthRadioButton.CheckedChanged, UserPassAuthRadioButton.CheckedChanged
            If (UserPassAuthRadioButton.Checked = True) Then
                UsernameTextBox.ReadOnly = False
                PasswordTextBox.ReadOnly = False
                UsernameTextBox.Text = ""
                PasswordTextBox.Text = ""

                UsernameTextBox.Focus()
            Else
                UsernameTextBox.ReadOnly = True
                PasswordTextBox.ReadOnly = True
                UsernameTextBox.Text = System.Threading.Thread.CurrentPrincipal.Identity.Name
                PasswordTextBox.Text = ""

                OKBtn.Focus()
            End If
        End Sub

        Private Sub LoginDialogEx_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            ' Runs the handler once on load so the fields match the starting mode, even if no
            ' CheckedChanged fired before the form appeared.
            AuthRadioButtons_CheckedChanged(sender, e)
        End Sub

        ''' <summary>
        ''' Windows is reported only while its radio button is checked; every other state reads as
        ''' UsernamePassword. Setting a value outside the enum changes nothing.
        ''' </summary>
        Public Property AuthType() As LoginDialog.AuthenticationType
            Get
                If (WindowsAuthRadioButton.Checked) Then
                    Return LoginDialog.AuthenticationType.Windows
                Else
                    Return LoginDialog.AuthenticationType.UsernamePassword
                End If
            End Get
            Set(value As LoginDialog.AuthenticationType)
                Select Case value
                    Case LoginDialog.AuthenticationType.Windows
                        WindowsAuthRadioButton.Checked = True
                    Case LoginDialog.AuthenticationType.UsernamePassword
                        UserPassAuthRadioButton.Checked = True
                End Select
            End Set
        End Property

#End Region

#Region " Password waring controls "

        Private Sub OKBtn_Click(sender As System.Object, e As System.EventArgs) Handles OKBtn.Click
            ' The event runs synchronously, and Result starts False. With no subscriber, or a
            ' handler that never sets it, the login counts as failed.
            Dim evArgs As New LoginDialog.AuthenticateEventArgs(AuthType, UsernameTextBox.Text, PasswordTextBox.Text)
            ParentCls.OnAuthenticate(evArgs)
            If (evArgs.Result) Then
                ' Setting DialogResult ends the modal ShowDialog call.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Else
                ErrorLabel.Visible = True
                ' An empty or Nothing message falls back to the built-in error text.
                If (evArgs.Message IsNot Nothing AndAlso evArgs.Message <> "") Then
                    ErrorLabel.Text = evArgs.Message
                Else
                    ErrorLabel.Text = "Username o password non corretti."
                End If
            End If
        End Sub

        Private Sub CancelBtn_Click(sender As System.Object, e As System.EventArgs) Handles CancelBtn.Click
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End Sub

        Private Sub UsernameTextBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles UsernameTextBox.KeyPress
            ' In username/password mode, typed backslash and slash characters are discarded with a
            ' beep. Windows mode skips this check because the field is read-only.
            If (UserPassAuthRadioButton.Checked) Then
                If (CStr(e.KeyChar) = "\" Or CStr(e.KeyChar) = "/") Then
                    e.Handled = True
                    Beep()
                End If
            End If
        End Sub

#End Region

    End Class

    Public Class LoginDialog
        Implements IDisposable

        ''' <summary>
        ''' Created in the constructor and released in Dispose, so the same form can be shown
        ''' repeatedly until then.
        ''' </summary>
        Private Dlg As LoginDialogEx = Nothing

        Public Enum AuthenticationType
            Windows = 0
            UsernamePassword = 1
        End Enum

#Region " Constructors "

        Public Sub New(ByVal SoftwareName As String, ByVal AllowWindowsAuthentication As Boolean)
            Dlg = New LoginDialogEx(Me, SoftwareName, AllowWindowsAuthentication)
        End Sub

#End Region

#Region " Properties "

#End Region

#Region " Methods "

        Public Function ShowDialog() As DialogResult
            Return Dlg.ShowDialog()
        End Function

        Public Function ShowDialog(ByVal owner As IWin32Window) As DialogResult
            Return Dlg.ShowDialog(owner)
        End Function

#End Region

#Region " IDisposable Support "

        ''' <summary>
        ''' Makes repeated Dispose calls harmless, because the form is disposed only on the first
        ''' call.
        ''' </summary>
        Private disposedValue As Boolean = False        ' Per rilevare chiamate ridondanti

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If (Dlg IsNot Nothing) Then
                        Dlg.Dispose()
                        Dlg = Nothing
                    End If
                End If

            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Non modificare questo codice. Inserire il codice di ripulitura in Dispose(ByVal disposing As Boolean)
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

#End Region

#Region " Events "

        ''' <summary>
        ''' The constructor fixes AuthType, Username and Password. Result and Message are plain
        ''' writable fields that the handler fills in to report the outcome back to the form.
        ''' </summary>
        Public Class AuthenticateEventArgs
            Inherits EventArgs

            Public ReadOnly AuthType As AuthenticationType
            Public ReadOnly Username As String
            Public ReadOnly Password As String

            Public Result As Boolean = False
            Public Message As String = ""

            Friend Sub New(ByVal AuthType As AuthenticationType, ByVal Username As String, ByVal Password As String)
                MyBase.New()

                Me.AuthType = AuthType
                Me.Username = Username
                Me.Password = Password
            End Sub
        End Class

        Public Event Authenticate(ByVal sender As Object, ByVal e As AuthenticateEventArgs)

        ''' <summary>
        ''' Protected Friend so the form in the same assembly can raise the event. Every handler
        ''' receives the same args object, so the last one to set Result decides.
        ''' </summary>
        Protected Friend Sub OnAuthenticate(ByVal e As AuthenticateEventArgs)
            RaiseEvent Authenticate(Me, e)
        End Sub

#End Region

    End Class

End Namespace
