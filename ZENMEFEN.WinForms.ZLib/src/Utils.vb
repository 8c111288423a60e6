Imports ZENMEFEN.ZLib
Imports System.Drawing.Drawing2D.InterpolationMode

''' <summary>
''' Classe di utilità
''' </summary>
''' <remarks></remarks>
Public Class Utils

    ''' <summary>
    ''' The class has only shared members, and the private constructor stops it from being
    ''' instantiated.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Looks up the resource named after the trimmed, upper-cased model plus "_256", so " abc "
    ''' gives "ABC_256". Nothing becomes an empty name. Any name with no matching resource gets
    ''' UNKNOWN_256.
    ''' </summary>
    Private Shared Function GetBaseImage(ModelName As String, Optional PixelFormat As Drawing.Imaging.PixelFormat = Imaging.PixelFormat.Format32bppArgb) As Bitmap

        'Prepara il nome
        ModelName = If(ModelName, "").Trim.ToUpper

        'Carica l'immagine base
        Dim BMP As Bitmap = My.Resources.ResourceManager.GetObject($"{ModelName}_256")
        If BMP Is Nothing Then

            'Immagine sconosciuta
            BMP = My.Resources.UNKNOWN_256

        End If

        'Porta la bitmap al formato richiesto
        If PixelFormat <> Drawing.Imaging.PixelFormat.Format32bppArgb Then

            'Crea un clone nel formato richiesto
            Dim Clone As New Bitmap(BMP.Width, BMP.Height, PixelFormat)
            ' Drawing the source onto a bitmap created in the requested format is what
            ' converts its pixels to that format.
            Using g As Graphics = Graphics.FromImage(Clone)
                g.DrawImage(BMP, New Point(0, 0))
            End Using
            BMP.Dispose()

            'Ritorna
            Return Clone

        End If

        Return BMP

    End Function

    ''' <summary>
    ''' The result is always a Size by Size square. The source comes back unchanged only when
    ''' its width already equals Size and the format is one listed below, as with Size 256 and
    ''' Format32bppArgb. Size 64 gives a new 64x64 bitmap.
    ''' </summary>
    Private Shared Function ResizeImage(BMP As Bitmap, Size As Integer, Optional PixelFormat As Drawing.Imaging.PixelFormat = Imaging.PixelFormat.Format32bppArgb) As Bitmap

        'Verifica se il formato richiesto gestisce la trasparenza
        Dim AlphaFormat As Boolean = False
        ' Formats in this list are treated as alpha formats and skip the magenta background.
        Select Case PixelFormat
            Case Imaging.PixelFormat.Alpha,
                 Imaging.PixelFormat.PAlpha,
                 Imaging.PixelFormat.Format32bppPArgb,
                 Imaging.PixelFormat.Format64bppPArgb,
                 Imaging.PixelFormat.Format32bppArgb,
                 Imaging.PixelFormat.Format64bppArgb
                AlphaFormat = True
        End Select

        'Verifica se necessario ridimensionare
        If Size <> BMP.Width OrElse Not AlphaFormat Then

            'Ritorna il clone ridimensionato
            Dim Clone As New Bitmap(Size, Size, PixelFormat)
            Using g As Graphics = Graphics.FromImage(Clone)

                ' Aspect-preserving drawing can leave margins, so without alpha the whole
                ' canvas is painted magenta first.
                If Not AlphaFormat Then

                    'Setta la qualità di interpolazione per il resize
                    g.InterpolationMode = High

                    'Colora lo sfondo
                    g.Clear(Color.Magenta)

                Else

                    'Setta la qualità di interpolazione per il resize
                    g.InterpolationMode = High

                End If

                'Traccia l'immagine sottoscala, mantenendo le proporzioni dell'originale
                g.DrawImage(BMP, Drawing2.Measures.ResizeWithAspectRatio(BMP.Size, Clone.Size))

            End Using
            ' The caller gets a new bitmap, and the source is not disposed here.
            Return Clone
        End If

        'Non ho ridimensionato nulla
        Return BMP

    End Function

    ''' <summary>
    ''' Riceve l'immagine (PNG 256) di un determinato prodotto e la ridimensiona alla
    ''' grandezza richiesta.
    ''' </summary>
    ''' <param name="Model">Il modello richiesto</param>
    ''' <param name="Size">Il ridimensionamento richiesto (solo quadrata)</param>
    ''' <param name="PixelFormat">Il formato dell'immagine da ricevere, default ARGB + Alpha</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDeviceImage(Model As ZTermModel, Size As Integer, Optional PixelFormat As Drawing.Imaging.PixelFormat = Imaging.PixelFormat.Format32bppArgb) As Bitmap

        'Restituisce l'immagine
        Return GetDeviceImage(Model.ToString, Size, PixelFormat)

    End Function

    ''' <summary>
    ''' Riceve l'immagine (PNG 256) di un determinato prodotto e la ridimensiona alla
    ''' grandezza richiesta.
    ''' </summary>
    ''' <param name="ModelName">Il modello richiesto</param>
    ''' <param name="Size">Il ridimensionamento richiesto (solo quadrata)</param>
    ''' <param name="PixelFormat">Il formato dell'immagine da ricevere, default ARGB + Alpha</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDeviceImage(ModelName As String, Size As Integer, Optional PixelFormat As Drawing.Imaging.PixelFormat = Imaging.PixelFormat.Format32bppArgb) As Bitmap

        'Carica l'immagine a 256x256 in formato ARGB+Alpha
        Dim BMP As Bitmap = GetBaseImage(ModelName)

        'Restituisce l'immagine
        Dim Result As Bitmap = ResizeImage(BMP, Size, PixelFormat)
        If Result IsNot BMP Then BMP.Dispose()
        Return Result

    End Function

    ''' <summary>
    ''' Riceve l'immagine (PNG 256) di un determinato terminale e la ridimensiona alla
    ''' grandezza richiesta (Usa il prodotto se presente, altrimenti ne recupera la descrizione)
    ''' </summary>
    ''' <param name="Term">Il terminale</param>
    ''' <param name="Size">Il ridimensionamento richiesto (solo quadrata)</param>
    ''' <param name="PixelFormat">Il formato dell'immagine da ricevere, default ARGB + Alpha</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDeviceImage(Term As ZTerm, Size As Integer, Optional PixelFormat As Drawing.Imaging.PixelFormat = Imaging.PixelFormat.Format32bppArgb) As Bitmap

        'Carica l'immagine base
        Dim BMP As Bitmap
        ' The device model is used only when DeviceModelRequested is true, otherwise the
        ' UNKNOWN picture is used. Unlike the string overload, this one also applies the
        ' format to the base image.
        If Term.DeviceModelRequested Then

            'Carico l'immagine in base al nome del prodotto
            BMP = GetBaseImage(Term.DeviceModel, PixelFormat)

        Else

            'Carico l'immagine del terminale sconosciuto
            BMP = GetBaseImage(Nothing, PixelFormat)

        End If

        'Restituisce l'immagine
        Dim Result As Bitmap = ResizeImage(BMP, Size, PixelFormat)
        If Result IsNot BMP Then BMP.Dispose()
        Return Result

    End Function

End Class
