Namespace Drawing2

    ''' <summary>
    ''' Classe statica per applicare effetti su Bitmap
    ''' </summary>
    Public Class BitmapEffects

        ''' <summary>
        ''' Colora la bitmap specificata senza tener conto del canale alpha
        ''' </summary>
        ''' <param name="BMP">Bitmap da colorare</param>
        ''' <param name="Col">Colore applicato</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Colorize(BMP As Bitmap, Col As Color) As Bitmap
            ' Returns a new bitmap with BMP's size and pixel format. The image is drawn at the
            ' origin, then a rectangle filled with Col covers all of it. Col's alpha sets how much
            ' of the image shows through, and transparent areas are covered as well.
            ' Graphics.FromImage throws for indexed pixel formats, so those inputs fail.
            Dim ColBMP As Bitmap
            Dim G As Graphics

            ' Crea una Bitmap nuova nello stesso formato di input, creando prima quello d'appoggio
            ' altrimenti con Alpha viene sbiadita lo sfondo trasparente
            Colorize = New Bitmap(BMP.Width, BMP.Height, BMP.PixelFormat)
            ColBMP = New Bitmap(BMP.Width, BMP.Height, Imaging.PixelFormat.Format32bppArgb)
            G = Graphics.FromImage(ColBMP)

            Try
                G.Clear(Col)
            Finally
                G.Dispose()
                ColBMP.Dispose()
            End Try

            G = Graphics.FromImage(Colorize)

            Try
                G.DrawImage(BMP, New Point(0, 0))
                Using Br As New SolidBrush(Col)
                    G.FillRectangle(Br, New Rectangle(0, 0, BMP.Width, BMP.Height))
                End Using
                Return Colorize
            Finally
                G.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Colora la bitmap specificata senza tener conto del canale alpha
        ''' </summary>
        ''' <param name="BMP">Bitmap da colorare</param>
        ''' <param name="Col">Colore applicato</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Colorize(BMP As Bitmap, Col As Color, Alpha As Byte) As Bitmap
            ' Alpha replaces Col's own alpha, and Col's RGB is kept.
            Return Colorize(BMP, Color.FromArgb(Alpha, Col))
        End Function

        ''' <summary>
        ''' Colora la bitmap specificata considerando il suo canale Alpha
        ''' </summary>
        ''' <param name="BMP">Bitmap da colorare</param>
        ''' <param name="Col">Colore applicato</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function AlphaColorize(BMP As Bitmap, Col As Color) As Bitmap
            ' Works pixel by pixel with GetPixel/SetPixel, so the cost grows with width × height,
            ' and indexed formats are rejected by SetPixel. Each pixel keeps its own alpha. Only
            ' its RGB comes from the mix, weighted by Col.A / 255; for example, A = 128 gives
            ' about 0.5.
            Dim FinalColor As Color, BasePxColor As Color,
                i As Integer, z As Integer
            AlphaColorize = New Bitmap(BMP.Width, BMP.Height, BMP.PixelFormat)

            For i = 0 To BMP.Width - 1
                For z = 0 To BMP.Height - 1
                    BasePxColor = BMP.GetPixel(i, z)
                    FinalColor = Colors.Mix(BasePxColor, Col, Col.A / 255.0F)
                    AlphaColorize.SetPixel(i, z, Color.FromArgb(BasePxColor.A, FinalColor.R, FinalColor.G, FinalColor.B))
                Next
            Next

        End Function

        ''' <summary>
        ''' Colora la bitmap specificata considerando il suo canale Alpha
        ''' </summary>
        ''' <param name="BMP">Bitmap da colorare</param>
        ''' <param name="Col">Colore applicato</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function AlphaColorize(BMP As Bitmap, Col As Color, Alpha As Byte) As Bitmap
            Return AlphaColorize(BMP, Color.FromArgb(Alpha, Col))
        End Function

    End Class

End Namespace
