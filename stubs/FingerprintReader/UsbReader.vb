' Stand-in for the USB fingerprint reader (a device that can't be had here). Capture does not scan a
' finger: it returns a template generated from the reader's own data, different for every finger and
' every capture of this process.
Imports System.Security.Cryptography
Imports System.Text

Public Class UsbReader
    Implements IDisposable

    ''' <summary>Size of the templates this reader returns.</summary>
    Public Const TemplateSize As Integer = 512

    Private Shared Captures As Integer = 0

    ''' <summary>Returns the template of the finger placed on the reader as <paramref name="FingerIndex"/> (0-9).</summary>
    Public Function Capture(FingerIndex As Integer) As Byte()
        If FingerIndex < 0 OrElse FingerIndex > 9 Then Throw New ArgumentOutOfRangeException(NameOf(FingerIndex))
        Dim N As Integer = Threading.Interlocked.Increment(Captures)
        Dim Template(TemplateSize - 1) As Byte
        Using H As SHA256 = SHA256.Create()
            ' Blocks of SHA-256("finger <index>/<capture>/<block>") fill the template.
            For B As Integer = 0 To TemplateSize \ 32 - 1
                H.ComputeHash(Encoding.ASCII.GetBytes(String.Format("finger {0}/{1}/{2}", FingerIndex, N, B))).CopyTo(Template, B * 32)
            Next
        End Using
        Return Template
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class
