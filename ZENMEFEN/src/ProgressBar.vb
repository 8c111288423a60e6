Imports System.Drawing.Drawing2D

''' <summary>
''' Kulatá progress bar
''' </summary>
Public Class ProgressBar
    Implements IDisposable

    ''' <summary>
    ''' Změnila se progress bar?
    ''' </summary>
    Public ReadOnly Property Changed() As Boolean
        Get
            Return prvChanged
        End Get
    End Property
    ''' <summary>
    ''' Barva pozadí
    ''' </summary>
    Public BackColor As Color
    ''' <summary>
    ''' Barva pozadí procesbarru (progress)
    ''' </summary>
    Public BGColor1, BGColor2 As Color
    ''' <summary>
    ''' Barva čáry v progress
    ''' </summary>
    Public ForeColor1, ForeColor2 As Color
    ''' <summary>
    ''' Barva mřížky
    ''' </summary>
    Public GridColor As Color
    ''' <summary>
    ''' Barva pera, kterým je vykreslena čára progressu
    ''' </summary>
    Public BarPenColor As Color
    ''' <summary>
    ''' Jméno souboru, z něhož se bere vodoznak
    ''' </summary>
    Public ImageFileName As String
    ''' <summary>
    ''' URL, z které se bere vodoznak
    ''' </summary>
    Public ImageUrl As String
    ''' <summary>
    ''' Hodnota 100% progressbaru
    ''' </summary>
    Public FullValue As Single = 100
    ''' <summary>
    ''' Hodnota aktuální
    ''' </summary>
    Public CurrentValue As Single = 0
    ''' <summary>
    ''' Počet mřížkových kruhů
    ''' </summary>
    Public GridCount As Int16 = 10
    ''' <summary>
    ''' Počet pomocných mřížkových úseků
    ''' </summary>
    Public SubGridCount As Int16 = 10


    Private PCT As Bitmap
    Private GRP As Graphics

    Private prvDisposed As Boolean = False
    Private prvLastBarLen As Integer = -1
    Private prvChanged As Boolean = False

    ''' <summary>
    ''' Konstruktor progressu
    ''' </summary>
    ''' <param name="Width">Šířka progressu (bodů)</param>
    ''' <param name="Height">Výška progressu (bodů)</param>
    Public Sub New(ByVal Width As Integer, ByVal Height As Integer)
        'Vytvaření bitmapu
        PCT = New Bitmap(Width, Height, Imaging.PixelFormat.Format32bppArgb)
        ' This constructor leaves antialiasing off and all colors at Color.Empty, which is fully
        ' transparent, until they are assigned.
        GRP = Graphics.FromImage(PCT)
    End Sub

    ''' <summary>
    ''' Konstruktor progressu
    ''' </summary>
    ''' <param name="Width">Šířka progressu (bodů)</param>
    ''' <param name="Height">Výška progressu (bodů)</param>
    ''' <param name="BackCol">Pozadí progressbaru</param>
    ''' <param name="ForeCol1">Barva 1 progressbaru</param>
    ''' <param name="ForeCol2">Barva 2 progressbaru</param>
    ''' <param name="BarPenCol">Barva čáry v prgoressbaru</param>
    ''' <param name="GridCol">Barva mřížky</param>
    ''' <param name="BGCol1">Barva pozadí progressbaru 1</param>
    ''' <param name="BGCol2">Barva pozadí progressbaru 2</param>
    Public Sub New(ByVal Width As Integer, ByVal Height As Integer, ByVal BackCol As Color, ByVal ForeCol1 As Color, ByVal ForeCol2 As Color, ByVal BarPenCol As Color, ByVal GridCol As Color, ByVal BGCol1 As Color, ByVal BGCol2 As Color)
        'Vytvaření bitmapu
        PCT = New Bitmap(Width, Height, Imaging.PixelFormat.Format32bppArgb)
        GRP = Graphics.FromImage(PCT)
        GRP.SmoothingMode = SmoothingMode.AntiAlias

        BackColor = BackCol
        ForeColor1 = ForeCol1
        ForeColor2 = ForeCol2
        GridColor = GridCol
        BarPenColor = BarPenCol
        BGColor1 = BGCol1
        BGColor2 = BGCol2
    End Sub

    ''' <summary>
    ''' Vykreslí progressbar
    ''' </summary>
    Public Function Render() As Bitmap
        ' Leaves room for the right end cap. For a 200×20 bitmap the bar runs 200 - 10 - 2 = 188
        ' pixels.
        Dim BarMaxLen As Integer = PCT.Width - PCT.Height \ 2 - 2
        Dim BarHgt As Integer = PCT.Height
        Dim BarLen As Integer

        ' Values above FullValue are clamped here, so the bar stops at its full length.
        If CurrentValue > FullValue Then CurrentValue = FullValue

        ' CInt rounds to the nearest integer. For example, 50 of 100 on a 188-pixel track gives
        ' 94.
        BarLen = CInt(CurrentValue / FullValue * BarMaxLen)

        ' Changed reports only whether this call redrew the bitmap, so it is reset before the
        ' comparison.
        prvChanged = False

        'Měnil se progress bar? Jinak nestojí za to kreslit
        If BarLen <> prvLastBarLen Then
            'Brushes
            Dim GBrush1 As New LinearGradientBrush(New PointF(0, 0), New PointF(0, PCT.Height), ForeColor1, ForeColor2)
            Dim SBrush1 As New SolidBrush(ForeColor1)
            Dim BGBrush1 As New LinearGradientBrush(New PointF(0, 0), New PointF(0, PCT.Height), BGColor1, BGColor2)

            'Pens
            Dim BPen As New Pen(BarPenColor)
            ' Alpha 40 of 255 gives a faint pen for the inner half of the left cap outline.
            Dim BPen1 As New Pen(Color.FromArgb(40, BarPenColor))
            Dim GPen As New Pen(GridColor)
            Dim GPen1 As New Pen(Color.FromArgb(50, GridColor))
            Dim GPen2 As New Pen(Color.FromArgb(80, GridColor))
            Dim GPen3 As New Pen(Color.FromArgb(30, GridColor))

            'Pomocné body
            Dim Pts(3) As Point
            ' The corners are inset by a quarter of the height. The bottom row is Height - 1 so
            ' the lines stay inside the bitmap.
            Pts(0) = New Point(PCT.Height \ 4, 0)
            Pts(1) = New Point(PCT.Width - PCT.Height \ 4 - 1, 0)
            Pts(2) = New Point(PCT.Width - PCT.Height \ 4 - 1, PCT.Height - 1)
            Pts(3) = New Point(PCT.Height \ 4, PCT.Height - 1)

            'Obdélník
            '---------------
            Dim PBPath As New GraphicsPath(FillMode.Winding)
            Dim PBPath2 As New GraphicsPath(FillMode.Winding)

            Dim PBRects(2) As Rectangle
            PBRects(0) = New Rectangle(0, 0, PCT.Height \ 2, PCT.Height - 1)
            PBRects(1) = New Rectangle(Pts(0), New Size(BarMaxLen, BarHgt))
            PBRects(2) = New Rectangle(BarMaxLen, 0, PCT.Height \ 2, PCT.Height - 1)

            'Kreslení vlastní
            Dim CurrentPointX, SubPointX As Integer

            'Oddělovač bodů
            Dim Step1, Step2 As Single

            ' For example, 188 / 10 grid sections gives 18.8, and 10 sub-sections gives 1.88. A
            ' count of zero gives an infinite step, but the loops below then draw nothing.
            Step1 = CSng(BarMaxLen / GridCount)
            Step2 = Step1 / SubGridCount

            ' Everything is drawn onto the same bitmap, so the whole area is cleared first.
            Using BackBrush As New SolidBrush(BackColor), BackRegion As New Region(GRP.ClipBounds)
                GRP.FillRegion(BackBrush, BackRegion)
            End Using

            PBPath.AddEllipse(PBRects(0))
            PBPath.AddEllipse(PBRects(2))
            PBPath.AddRectangle(PBRects(1))
            ' The track is filled before the bar so the bar covers it.
            GRP.FillPath(BGBrush1, PBPath)

            'Metr foukaný
            GRP.FillEllipse(GBrush1, PBRects(0))
            GRP.FillRectangle(GBrush1, New Rectangle(Pts(0), New Size(BarLen, PCT.Height - 1)))
            ' This ellipse is centered on the bar's end. With height 20 and a bar length of 94, it
            ' starts at 5 + 94 - 5 = 94, is 10 wide, and is centered at 99.
            GRP.FillEllipse(SBrush1, New Rectangle(Pts(0).X + BarLen - PCT.Height \ 4, 0, PCT.Height \ 2, PCT.Height - 1))

            'Kreslení pomocné mřížky
            Dim CurRect As Rectangle

            If GridCount > 0 Then
                For i As Integer = 0 To GridCount - 1
                    ' The Single is rounded into an Integer. For example, 18.8 × 3 = 56.4 becomes
                    ' 56.
                    CurrentPointX = Step1 * i
                    CurRect = New Rectangle(CurrentPointX, 1, PCT.Height \ 2, PCT.Height - 2)

                    ' The first major mark is skipped because the left cap already marks the
                    ' start.
                    If i > 0 Then
                        ' The arcs cover only the upper part of each ellipse (225° to 315°), so
                        ' each mark looks like a curved tick.
                        GRP.DrawArc(GPen, CurRect, 225, 45)
                        GRP.DrawArc(GPen1, CurRect, 270, 45)
                    End If
                    For j As Integer = 1 To SubGridCount - 1
                        SubPointX = CurrentPointX + Step2 * j
                        CurRect = New Rectangle(SubPointX, 1, PCT.Height \ 2, PCT.Height - 2)
                        GRP.DrawArc(GPen2, CurRect, 235, 35)
                        GRP.DrawArc(GPen3, CurRect, 270, 35)
                    Next
                Next
            End If

            'Pruh obdelnice
            GRP.DrawLine(BPen, Pts(0), Pts(1))
            GRP.DrawLine(BPen, Pts(2), Pts(3))

            'Kulate konce
            '-------------------------
            GRP.DrawArc(BPen, PBRects(0), 90, 180)
            GRP.DrawArc(BPen1, PBRects(0), 270, 180)

            'Polokulatý konec
            Using CapBrush As New SolidBrush(Color.FromArgb(128, Color.White))
                GRP.FillEllipse(CapBrush, PBRects(2))
            End Using
            GRP.DrawEllipse(BPen, PBRects(2))

            ' The pens, brushes and paths hold GDI+ resources, so they are released on every
            ' redraw.
            GBrush1.Dispose()
            SBrush1.Dispose()
            BGBrush1.Dispose()
            BPen.Dispose()
            BPen1.Dispose()
            GPen.Dispose()
            GPen1.Dispose()
            GPen2.Dispose()
            GPen3.Dispose()
            PBPath.Dispose()
            PBPath2.Dispose()
            prvChanged = True

            ' The next call redraws only when the pixel length differs. A change of colors or grid
            ' counts alone does not trigger a redraw.
            prvLastBarLen = BarLen
        End If

        ' This is the internal bitmap, not a copy. Later renders draw over it, and Dispose frees
        ' it.
        Return PCT
    End Function

    ''' <summary>
    ''' Vykreslí progressbar do souboru
    ''' </summary>
    ''' <param name="FileName">Název souboru pro vykreslení</param>
    Public Function Render(ByVal FileName As String) As Bitmap
        ' Any failure, including the save, returns Nothing and the exception is discarded. Render
        ' runs first, so the state is updated even if saving fails.
        Try
            Dim Pct As Bitmap = Render()
            Pct.Save(FileName)
            Return Pct
        Catch
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Vykreslí progressbar na danou hodnotu
    ''' </summary>
    ''' <param name="NewCurrentValue">Hodnota, na kterou se vytvoří</param>
    Public Function Render(ByVal NewCurrentValue As Single) As Bitmap
        ' The value is kept, so later Render() calls use it too.
        CurrentValue = NewCurrentValue
        Return Render()
    End Function

    ''' <summary>
    ''' Vykreslí progressbar na danou hodnotu do souboru
    ''' </summary>
    ''' <param name="NewCurrentValue">Hodnota, na kterou se vytvoří</param>
    ''' <param name="FileName">Název souboru, do kterého se vytvoří</param>
    Public Function Render(ByVal NewCurrentValue As Single, ByVal FileName As String) As Bitmap
        CurrentValue = NewCurrentValue
        Return Render(FileName)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' After this, both fields are Nothing, so Render must not be called again.
        GRP.Dispose()
        PCT.Dispose()
        GRP = Nothing
        PCT = Nothing

        prvDisposed = True
    End Sub

End Class
