' Draws rounded, glossy panel and button backgrounds with GDI+. VistaUtils turns a rectangle and
' corner radius into closed GraphicsPath outlines, and Vista's two routines fill or stroke those
' paths in layers, each later layer painting over the earlier ones. In both routines the glow is
' an ellipse from CreateBottomRadialPath, filled with a path gradient that fades from the glow
' colour to transparent and clipped to a rounded rectangle. Every path, pen and brush is disposed
' in a Finally block.
Imports System.Drawing.Drawing2D

Namespace Drawing2

    Friend Class VistaUtils
        ''' <summary>
        ''' Each corner is a quarter-circle arc in a d-by-d box, and GDI+ joins consecutive arcs
        ''' with straight edges. For example, (0,0,100,40) with radius 5 gives d = 10 and boxes at
        ''' (0,0), (90,0), (90,30) and (0,30). The boxes overlap when twice the radius exceeds the
        ''' width or height.
        ''' </summary>
        Public Shared Function CreateRoundRectangle(rectangle As Rectangle, radius As Integer) As GraphicsPath
            Dim path As New GraphicsPath()
            Dim l As Integer = rectangle.Left
            Dim t As Integer = rectangle.Top
            Dim w As Integer = rectangle.Width
            Dim h As Integer = rectangle.Height
            Dim d As Integer = radius << 1

            path.AddArc(l, t, d, d, 180, 90)
            path.AddArc(l + w - d, t, d, d, 270, 90)
            path.AddArc(l + w - d, t + h - d, d, d, 0, 90)
            path.AddArc(l, t + h - d, d, d, 90, 90)
            path.CloseFigure()

            Return path
        End Function
        ''' <summary>
        ''' Only the top corners are arcs. The explicit lines run down to a square bottom-right
        ''' corner, along the bottom, and up to t + radius, where the first arc began.
        ''' </summary>
        Public Shared Function CreateTopRoundRectangle(rectangle As Rectangle, radius As Integer) As GraphicsPath
            Dim path As New GraphicsPath()
            Dim l As Integer = rectangle.Left
            Dim t As Integer = rectangle.Top
            Dim w As Integer = rectangle.Width
            Dim h As Integer = rectangle.Height
            Dim d As Integer = radius << 1

            path.AddArc(l, t, d, d, 180, 90)
            path.AddLine(l + radius, t, l + w - radius, t)
            path.AddArc(l + w - d, t, d, d, 270, 90)
            path.AddLine(l + w, t + radius, l + w, t + h)
            path.AddLine(l + w, t + h, l, t + h)
            path.AddLine(l, t + h, l, t + radius)
            path.CloseFigure()

            Return path
        End Function
        ''' <summary>
        ''' The top line ends at l + w - radius, but the next line starts at (l + w, t + radius).
        ''' GDI+ joins the two with a straight segment, so each top corner becomes a radius-sized
        ''' diagonal. CloseFigure makes the top-left diagonal the same way, while the bottom corners
        ''' are arcs.
        ''' </summary>
        Public Shared Function CreateBottomRoundRectangle(rectangle As Rectangle, radius As Integer) As GraphicsPath
            Dim path As New GraphicsPath()
            Dim l As Integer = rectangle.Left
            Dim t As Integer = rectangle.Top
            Dim w As Integer = rectangle.Width
            Dim h As Integer = rectangle.Height
            Dim d As Integer = radius << 1

            path.AddLine(l + radius, t, l + w - radius, t)
            path.AddLine(l + w, t + radius, l + w, t + h - radius)
            path.AddArc(l + w - d, t + h - d, d, d, 0, 90)
            path.AddLine(l + w - radius, t + h, l + radius, t + h)
            path.AddArc(l, t + h - d, d, d, 90, 90)
            path.AddLine(l, t + h - radius, l, t + radius)
            path.CloseFigure()

            Return path
        End Function

    End Class

    ''' <summary>
    ''' Classe statica per disegnare i controlli in stile Vista
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Vista

        ''' <summary>
        ''' Disegno dello sfondo del pannello
        ''' </summary>
        ''' <param name="G">Oggetto Graphics su cui disegnare</param>
        ''' <param name="R">Area occupata dal controllo</param>
        ''' <param name="ButtonRadius">Raggio bordi curvi</param>
        ''' <param name="BackgroundColor">Colore di sfondo dello stile</param>
        ''' <param name="GlowColor">Colore di bagliore dello stile</param>
        ''' <remarks></remarks>
        Public Shared Sub DrawPanelBackground(G As Graphics, R As Rectangle,
                                              ByVal ButtonRadius As Integer, ByVal BackgroundColor As Color, ByVal GlowColor As Color)
            ' This changes the caller's Graphics and is not restored afterwards.
            G.SmoothingMode = SmoothingMode.AntiAlias

            ' Dropping one pixel and then insetting by 2 keeps the 3-pixel border drawn last
            ' inside R. For example, R (0,0,100,50) becomes (0,0,99,49) and then (2,2,95,45).
            Dim r0 As New Rectangle(R.Left, R.Top, R.Width - 1, R.Height - 1)
            r0.Inflate(-2, -2)
            ' r1 is the lower half of r0. With r0 (2,2,95,45), the top is CInt(24.5) = 24 because
            ' of round-to-even, which gives (2,24,95,23).
            Dim r1 As Rectangle = Rectangle.FromLTRB(r0.Left, CInt(r0.Top + r0.Height * 0.5), r0.Right, r0.Bottom)

            Dim path As GraphicsPath = Nothing
            Dim pen As Pen = Nothing
            Dim brush As Brush = Nothing
            Dim clipPath As GraphicsPath = Nothing
            Dim roundRect As GraphicsPath = Nothing
            Dim gpBrush As PathGradientBrush = Nothing

            Try
                path = VistaUtils.CreateRoundRectangle(r0, ButtonRadius)
                ' The gradient endpoints are measured from y 0 of the Graphics rather than from
                ' r0.Top.
                brush = New LinearGradientBrush(New Point(0, 0), New Point(0, r0.Height + 1), Colors.ChangeBrightness(BackgroundColor, 1.5F), Colors.ChangeBrightness(BackgroundColor, 0.7F))
                G.FillPath(brush, path)
            Finally
                If brush IsNot Nothing Then brush.Dispose()
                If path IsNot Nothing Then path.Dispose()
            End Try

            Try
                clipPath = VistaUtils.CreateRoundRectangle(r0, ButtonRadius)
                ' Intersect keeps any clip the caller already set. ResetClip below then removes
                ' the whole clip, the caller's included.
                G.SetClip(clipPath, CombineMode.Intersect)

                ' The ellipse is larger than r1 and centred on r1's bottom middle, so the clip
                ' trims it to a soft glow rising from the bottom edge.
                roundRect = CreateBottomRadialPath(r1)
                gpBrush = New PathGradientBrush(roundRect)
                Dim rect As RectangleF = roundRect.GetBounds()
                gpBrush.CenterPoint = New System.Drawing.PointF((rect.Left + rect.Right) / 2.0F, (rect.Top + rect.Bottom) / 2.0F)
                gpBrush.CenterColor = GlowColor
                gpBrush.SurroundColors = {Color.FromArgb(0, GlowColor)}

                G.FillPath(gpBrush, roundRect)
                G.ResetClip()
            Finally
                If roundRect IsNot Nothing Then roundRect.Dispose()
                If clipPath IsNot Nothing Then clipPath.Dispose()
                If gpBrush IsNot Nothing Then gpBrush.Dispose()
            End Try

            Try
                path = VistaUtils.CreateRoundRectangle(r0, ButtonRadius)
                ' The pen is centred on the path, so it extends 1.5 pixels outward, which stays
                ' within the 2-pixel inset. Drawing it last places it over the glow.
                pen = New Pen(Colors.ChangeBrightness(BackgroundColor, 0.3F), 3)
                G.DrawPath(pen, path)
            Finally
                If pen IsNot Nothing Then pen.Dispose()
                If path IsNot Nothing Then path.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Disegno dello sfondo del pulsante
        ''' </summary>
        ''' <param name="G">Oggetto Graphics su cui disegnare</param>
        ''' <param name="R">Area occupata dal controllo</param>
        ''' <param name="ButtonRadius">Raggio bordi curvi</param>
        ''' <param name="BackgroundColor">Colore di sfondo dello stile</param>
        ''' <param name="HighlightColor">Colore di rilevamento dello stile</param>
        ''' <param name="GlowColor">Colore di bagliore dello stile</param>
        ''' <remarks></remarks>
        Public Shared Sub DrawButtonBackground(G As Graphics, R As Rectangle,
                                               ByVal ButtonRadius As Integer, ByVal BackgroundColor As Color,
                                               ByVal HighlightColor As Color, ByVal GlowColor As Color)

            G.SmoothingMode = SmoothingMode.AntiAlias

            ' Here r1 and r2 are inset by 1 and 2 pixels, r3 is the top half and r5 the bottom
            ' half. The Integer assignment from "/" rounds to even. For example, R (0,0,80,30)
            ' gives r0 (0,0,79,29), a height of 14 for r3, and r5 (0,14,79,15).
            Dim r0 As New Rectangle(R.Left, R.Top, R.Width - 1, R.Height - 1)
            Dim r1 As Rectangle = r0
            r1.Inflate(-1, -1)
            Dim r2 As Rectangle = r1
            r2.Inflate(-1, -1)
            Dim r3 As Rectangle = r0
            r3.Height = r3.Height / 2
            Dim r4 As Rectangle = r2
            r4.Height = r4.Height / 2
            Dim r5 As Rectangle = Rectangle.FromLTRB(r0.Left, CInt(r0.Top + r0.Height * 0.5), r0.Right, r0.Bottom)

            Dim path As GraphicsPath = Nothing
            Dim pen As Pen = Nothing
            Dim brush As Brush = Nothing
            Dim roundRect As GraphicsPath = Nothing
            Dim clipPath As GraphicsPath = Nothing
            Dim roundRect_lb As GraphicsPath = Nothing
            Dim gpBrush As PathGradientBrush = Nothing

            Dim baseColor As Color = Colors.Mix(BackgroundColor, Color.White, 0.5F)

            ' draw outer border
            Try
                ' Layers go outer border, top highlight, black inner border, base-colour border
                ' and bottom glow. Reordering them changes which one shows on top.
                path = VistaUtils.CreateRoundRectangle(r0, ButtonRadius)
                pen = New Pen(Colors.Mix(BackgroundColor, Color.Black, 0.5F))
                G.DrawPath(pen, path)
            Finally
                If pen IsNot Nothing Then pen.Dispose()
                If path IsNot Nothing Then path.Dispose()
            End Try


            Dim gradientTopColor, gradientBottomColor As Color
            Try
                gradientTopColor = Colors.Mix(BackgroundColor, HighlightColor, 1.0F, 217)
                gradientBottomColor = Colors.Mix(BackgroundColor, HighlightColor, 0.8F, 74)
                path = VistaUtils.CreateTopRoundRectangle(r3, ButtonRadius)
                ' The gradient spans r3 from Top to Bottom + 1, so it covers exactly the top half.
                brush = New LinearGradientBrush(New Point(0, r3.Top), New Point(0, r3.Bottom + 1), gradientTopColor, gradientBottomColor)
                G.FillPath(brush, path)
            Finally
                If brush IsNot Nothing Then brush.Dispose()
                If path IsNot Nothing Then path.Dispose()
            End Try

            Try
                path = VistaUtils.CreateRoundRectangle(r1, ButtonRadius)
                pen = New Pen(Color.Black)
                G.DrawPath(pen, path)
            Finally
                If path IsNot Nothing Then path.Dispose()
                If pen IsNot Nothing Then pen.Dispose()
            End Try

            Dim lightColorTop As Color = Color.FromArgb(85, Color.White)
            Dim lightColorBottom As Color = Color.FromArgb(1, Color.White)
            Try
                path = VistaUtils.CreateRoundRectangle(r2, ButtonRadius)
                pen = New Pen(baseColor)
                G.DrawPath(pen, path)
            Finally
                If pen IsNot Nothing Then pen.Dispose()
                If path IsNot Nothing Then path.Dispose()
            End Try

            Try
                ' The glow is confined to the rounded bottom half. The ellipse centre falls on
                ' r5's bottom middle, at (39.5, 29) in the example above.
                clipPath = VistaUtils.CreateRoundRectangle(r5, ButtonRadius)
                G.SetClip(clipPath, CombineMode.Intersect)

                roundRect_lb = CreateBottomRadialPath(r5)
                gpBrush = New PathGradientBrush(roundRect_lb)

                ' With alpha 255 the glow centre is fully opaque.
                Dim centerColorAlpha As Integer = 255
                Dim rect As RectangleF = roundRect_lb.GetBounds()
                gpBrush.CenterPoint = New System.Drawing.PointF((rect.Left + rect.Right) / 2.0F, (rect.Top + rect.Bottom) / 2.0F)
                gpBrush.CenterColor = Color.FromArgb(centerColorAlpha, GlowColor)
                gpBrush.SurroundColors = {Color.FromArgb(0, GlowColor)}

                G.FillPath(gpBrush, roundRect_lb)
                G.ResetClip()
            Finally
                If roundRect_lb IsNot Nothing Then roundRect_lb.Dispose()
                If clipPath IsNot Nothing Then clipPath.Dispose()
                If gpBrush IsNot Nothing Then gpBrush.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' The centre stays at X + W/2 horizontally and moves to Y + H, the rectangle's bottom
        ''' edge, vertically. For example, (2,24,95,23) becomes X -31.25, Y 20.55, W 161.5 and H
        ''' 52.9, which centres the ellipse at (49.5, 47).
        ''' </summary>
        Friend Shared Function CreateBottomRadialPath(rectangle As Rectangle) As GraphicsPath
            Dim path As New GraphicsPath()
            Dim r As RectangleF = rectangle

            r.X = CSng(r.X - r.Width * 0.35F)
            r.Y = CSng(r.Y - r.Height * 0.15F)
            r.Width = CSng(r.Width * 1.7F)
            r.Height = CSng(r.Height * 2.3F)

            path.AddEllipse(r)
            path.CloseFigure()
            Return path
        End Function
    End Class

End Namespace
