Namespace Drawing2

    Public Class BitmapUtils
        Private Sub New()
        End Sub

        Public Shared Function LoadFromFile(Filename As String) As Image
            Dim BmpFS As IO.FileStream
            ' FileMode.Open throws when the file is missing instead of creating it. The stream is
            ' closed on every path.
            BmpFS = New IO.FileStream(Filename, IO.FileMode.Open, IO.FileAccess.Read)

            Try
                ' The image reads from this copy for as long as it lives, so the copy stays open.
                Dim MemFS As New IO.MemoryStream()
                BmpFS.CopyTo(MemFS)
                MemFS.Position = 0
                Return Image.FromStream(MemFS)
            Finally
                BmpFS.Close()
            End Try
        End Function

    End Class

End Namespace
