' Dialog shown with the exception raised while creating the USB fingerprint reader's ActiveX
' object. On load it shows the install procedure as RTF, and the stored exception is passed on
' only when the details button is clicked.
Imports ZENMEFEN.WinForms.PWFunctions

Public Class FingerInstallDialog

    Dim Exception As Exception

    Public Sub New(ByVal Ex As Exception)
        InitializeComponent()
        Exception = Ex
    End Sub

    Private Sub ProceduraRichTextBox_LinkClicked(sender As Object, e As System.Windows.Forms.LinkClickedEventArgs) Handles ProceduraRichTextBox.LinkClicked
        ' The clicked link text is opened through the shell's default handler.
        Process.Start(e.LinkText)
    End Sub

    Private Sub FingerInstallDialog_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' The 64-bit or 32-bit procedure is chosen from the operating system's bitness, not the
        ' process's.
        If Environment.Is64BitOperatingSystem Then
            ProceduraRichTextBox.Rtf = My.Resources.USBFingerInstall64bit
        Else
            ProceduraRichTextBox.Rtf = My.Resources.USBFingerInstall32bit
        End If
    End Sub

    Private Sub ErrorDetailsButton_Click(sender As Object, e As System.EventArgs) Handles ErrorDetailsButton.Click
        MainModule.ElabEx(Exception, "Errore creazione oggetto ActiveX lettore impronte USB")
    End Sub

End Class
