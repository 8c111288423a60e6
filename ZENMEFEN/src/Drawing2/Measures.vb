Namespace Drawing2

    ''' <summary>
    ''' Shared helpers only. The private constructor prevents instances.
    ''' </summary>
    Public Class Measures
        Private Sub New()
        End Sub

#Region "Rectangle"

        ''' <summary>
        ''' Ridimensiona come il rettangolo specificato con l'aspetto originale e misura di output massima specificati
        ''' </summary>
        ''' <param name="OriginalArea">Area originale usata per il calcolo della proporzione</param>
        ''' <param name="DestinationArea">Area di output usata per contenere lo scaling proporzionale dell'area originale</param>
        ''' <returns>L'area di output contenente la proporzione dell'area originale all'interno dell'area di destinazione specificata</returns>
        ''' <remarks></remarks>
        Public Shared Function ResizeWithAspectRatio(ByVal OriginalArea As Size, ByVal DestinationArea As Size) As Rectangle
            ' The destination is placed at the origin, so the result is offset only by the
            ' centring.
            Return ResizeWithAspectRatio(OriginalArea, New Rectangle(0, 0, DestinationArea.Width, DestinationArea.Height))
        End Function

        ''' <summary>
        ''' Ridimensiona come il rettangolo specificato con l'aspetto originale e misura di output massima specificati
        ''' </summary>
        ''' <param name="OriginalArea">Area originale usata per il calcolo della proporzione</param>
        ''' <param name="DestinationRect">Rettangolo di output in cui conterrà lo scaling proporzionale dell'area originale</param>
        ''' <returns>L'area di output, all'interno del rettangolo di destinazione specificata, contenente la proporzione dell'area originale </returns>
        ''' <remarks></remarks>
        Public Shared Function ResizeWithAspectRatio(ByVal OriginalArea As Size, ByVal DestinationRect As Rectangle) As Rectangle
            ' Division on integers here is floating point, so a zero height gives an infinite or
            ' NaN ratio instead of a DivideByZeroException.
            Dim FinalAR As Single = OriginalArea.Width / OriginalArea.Height
            Dim ImmAR As Single = DestinationRect.Width / DestinationRect.Height
            Dim FinalRect As Rectangle

            ' A wider original fills the destination width and is centred vertically. Otherwise it
            ' fills the height and is centred horizontally, and equal ratios take that second
            ' branch. Example: 400×200 into 100×100 gives width 100, height 100 / 400 × 200 = 50,
            ' and Y = (100 − 50) / 2 = 25.
            If FinalAR > ImmAR Then
                ' Allungo vert
                FinalRect.Width = DestinationRect.Width
                FinalRect.X = DestinationRect.X
                ' The Double results are rounded when stored in the Integer fields.
                FinalRect.Height = DestinationRect.Width / OriginalArea.Width * OriginalArea.Height
                FinalRect.Y = DestinationRect.Y + (DestinationRect.Height - FinalRect.Height) / 2
            Else
                ' Allungo oriz
                FinalRect.Height = DestinationRect.Height
                FinalRect.Y = DestinationRect.Y
                FinalRect.Width = DestinationRect.Height / OriginalArea.Height * OriginalArea.Width
                FinalRect.X = DestinationRect.X + (DestinationRect.Width - FinalRect.Width) / 2
            End If

            Return FinalRect
        End Function

        ''' <summary>
        ''' Ridimensiona come il rettangolo specificato con l'aspetto originale e misura di output massima specificati
        ''' </summary>
        ''' <param name="OriginalArea">Area originale usata per il calcolo della proporzione</param>
        ''' <param name="DestinationArea">Area di output usata per contenere lo scaling proporzionale dell'area originale</param>
        ''' <returns>L'area di output contenente la proporzione dell'area originale all'interno dell'area di destinazione specificata</returns>
        ''' <remarks></remarks>
        Public Shared Function ResizeWithAspectRatio(ByVal OriginalArea As SizeF, ByVal DestinationArea As SizeF) As RectangleF
            Return ResizeWithAspectRatio(OriginalArea, New RectangleF(0, 0, DestinationArea.Width, DestinationArea.Height))
        End Function

        ''' <summary>
        ''' Ridimensiona come il rettangolo specificato con l'aspetto originale e misura di output massima specificati
        ''' </summary>
        ''' <param name="OriginalArea">Area originale usata per il calcolo della proporzione</param>
        ''' <param name="DestinationRect">Rettangolo di output in cui conterrà lo scaling proporzionale dell'area originale</param>
        ''' <returns>L'area di output, all'interno del rettangolo di destinazione specificata, contenente la proporzione dell'area originale </returns>
        ''' <remarks></remarks>
        Public Shared Function ResizeWithAspectRatio(ByVal OriginalArea As SizeF, ByVal DestinationRect As RectangleF) As RectangleF
            ' Same placement rule and branch choice as the Rectangle overload; see the example
            ' there.
            Dim FinalAR As Single = OriginalArea.Width / OriginalArea.Height
            Dim ImmAR As Single = DestinationRect.Width / DestinationRect.Height
            Dim FinalRect As RectangleF

            If FinalAR > ImmAR Then
                ' Allungo vert
                FinalRect.Width = DestinationRect.Width
                FinalRect.X = DestinationRect.X
                FinalRect.Height = DestinationRect.Width / OriginalArea.Width * OriginalArea.Height
                FinalRect.Y = DestinationRect.Y + (DestinationRect.Height - FinalRect.Height) / 2
            Else
                ' Allungo oriz
                FinalRect.Height = DestinationRect.Height
                FinalRect.Y = DestinationRect.Y
                FinalRect.Width = DestinationRect.Height / OriginalArea.Height * OriginalArea.Width
                FinalRect.X = DestinationRect.X + (DestinationRect.Width - FinalRect.Width) / 2
            End If

            Return FinalRect
        End Function

#End Region

#Region "Point in rect"

        ''' <summary>
        ''' Restituisce se il punto indicato è contenuto nel rettangolo specificato
        ''' </summary>
        ''' <param name="P">Punto da verificare</param>
        ''' <param name="Rect">Rettangolo in cui verificare se contiene il punto</param>
        ''' <remarks></remarks>
        Public Shared Function IsPointWithinRect(ByVal P As Point, ByVal Rect As Rectangle) As Boolean
            ' All four edges are inclusive, and Right/Bottom are X + Width and Y + Height. Unlike
            ' Rectangle.Contains, this means Rect (0,0,10,10) contains (10,10).
            Return P.X >= Rect.Left AndAlso P.X <= Rect.Right AndAlso P.Y >= Rect.Top AndAlso P.Y <= Rect.Bottom
        End Function

        ''' <summary>
        ''' Restituisce se il punto indicato è contenuto nel rettangolo specificato
        ''' </summary>
        ''' <param name="P">Punto da verificare</param>
        ''' <param name="Rect">Rettangolo in cui verificare se contiene il punto</param>
        ''' <remarks></remarks>
        Public Shared Function IsPointWithinRect(ByVal P As PointF, ByVal Rect As RectangleF) As Boolean
            ' Inclusive on all four edges, like the integer overload.
            Return P.X >= Rect.Left AndAlso P.X <= Rect.Right AndAlso P.Y >= Rect.Top AndAlso P.Y <= Rect.Bottom
        End Function

        ''' <summary>
        ''' Restituisce se il punto indicato è contenuto nel rettangolo specificato
        ''' </summary>
        ''' <param name="X">Coordinata X del punto da verificare</param>
        ''' <param name="Y">Coordinata Y del punto da verificare</param>
        ''' <param name="Rect">Rettangolo in cui verificare se contiene il punto</param>
        ''' <remarks></remarks>
        Public Shared Function IsPointWithinRect(ByVal X As Integer, ByVal Y As Integer, ByVal Rect As Rectangle) As Boolean
            Return X >= Rect.Left AndAlso X <= Rect.Right AndAlso Y >= Rect.Top AndAlso Y <= Rect.Bottom
        End Function

        ''' <summary>
        ''' Restituisce se il punto indicato è contenuto nel rettangolo specificato
        ''' </summary>
        ''' <param name="X">Coordinata X del punto da verificare</param>
        ''' <param name="Y">Coordinata Y del punto da verificare</param>
        ''' <param name="Rect">Rettangolo in cui verificare se contiene il punto</param>
        ''' <remarks></remarks>
        Public Shared Function IsPointWithinRect(ByVal X As Single, ByVal Y As Single, ByVal Rect As RectangleF) As Boolean
            Return X >= Rect.Left AndAlso X <= Rect.Right AndAlso Y >= Rect.Top AndAlso Y <= Rect.Bottom
        End Function

#End Region

#Region "Rectangle vertexes"

        ''' <summary>
        ''' The declared order here is not the order in which GetRectVertexes returns the corners.
        ''' </summary>
        Public Enum RectangleVertexEnum
            TopRight
            BottomRight
            BottomLeft
            TopLeft
        End Enum

        Public Overloads Shared Function GetRectVertex(ByVal R As Rectangle, ByVal Vertex As RectangleVertexEnum) As Point
            ' Corners use Right and Bottom, i.e. X + Width and Y + Height, so BottomRight of
            ' (0,0,10,10) is (10,10).
            Select Case Vertex
                Case RectangleVertexEnum.BottomLeft
                    Return New Point(R.Left, R.Bottom)
                Case RectangleVertexEnum.BottomRight
                    Return New Point(R.Right, R.Bottom)
                Case RectangleVertexEnum.TopLeft
                    Return New Point(R.Left, R.Top)
                Case RectangleVertexEnum.TopRight
                    Return New Point(R.Right, R.Top)
            End Select

            ' Reached only for a value outside the four members, such as an integer cast to the
            ' enum.
            Throw New ArgumentOutOfRangeException("Vertex not valid!")
        End Function

        Public Overloads Shared Function GetRectVertex(ByVal R As RectangleF, ByVal Vertex As RectangleVertexEnum) As PointF
            Select Case Vertex
                Case RectangleVertexEnum.BottomLeft
                    Return New PointF(R.Left, R.Bottom)
                Case RectangleVertexEnum.BottomRight
                    Return New PointF(R.Right, R.Bottom)
                Case RectangleVertexEnum.TopLeft
                    Return New PointF(R.Left, R.Top)
                Case RectangleVertexEnum.TopRight
                    Return New PointF(R.Right, R.Top)
            End Select

            Throw New ArgumentOutOfRangeException("Vertex not valid!")
        End Function

        Public Shared Function GetRectVertexes(ByVal R As Rectangle) As Point()
            ' The order is BottomLeft, BottomRight, TopLeft, TopRight. That is neither the enum's
            ' order nor a path around the rectangle, and callers that index the array depend on
            ' it.
            GetRectVertexes = {GetRectVertex(R, RectangleVertexEnum.BottomLeft),
                               GetRectVertex(R, RectangleVertexEnum.BottomRight),
                               GetRectVertex(R, RectangleVertexEnum.TopLeft),
                               GetRectVertex(R, RectangleVertexEnum.TopRight)}
        End Function

        Public Shared Function GetRectVertexes(ByVal R As RectangleF) As PointF()
            GetRectVertexes = {GetRectVertex(R, RectangleVertexEnum.BottomLeft),
                               GetRectVertex(R, RectangleVertexEnum.BottomRight),
                               GetRectVertex(R, RectangleVertexEnum.TopLeft),
                               GetRectVertex(R, RectangleVertexEnum.TopRight)}
        End Function

        ''' <summary>
        ''' True when the rectangles overlap, edges included: when a corner of either lies within
        ''' the other, or when they cross with no corner inside. Rectangles that only share an edge
        ''' or a single corner therefore count as touching.
        ''' </summary>
        Public Overloads Shared Function AreRectTouching(ByVal R1 As Rectangle, ByVal R2 As Rectangle) As Boolean
            Dim R1V(3) As Point, R2V(3) As Point
            R1V = GetRectVertexes(R1)
            R2V = GetRectVertexes(R2)

            For i As Int16 = 0 To 3
                If IsPointWithinRect(R1V(i), R2) Then
                    Return True
                ElseIf IsPointWithinRect(R2V(i), R1) Then
                    Return True
                End If
            Next

            Return R1.Left <= R2.Right AndAlso R2.Left <= R1.Right AndAlso R1.Top <= R2.Bottom AndAlso R2.Top <= R1.Bottom
        End Function

        ''' <summary>
        ''' Same rule for RectangleF. The corners are this namespace's PointF.
        ''' </summary>
        Public Overloads Shared Function AreRectTouching(ByVal R1 As RectangleF, ByVal R2 As RectangleF) As Boolean
            Dim R1V(3) As PointF, R2V(3) As PointF
            R1V = GetRectVertexes(R1)
            R2V = GetRectVertexes(R2)

            For i As Int16 = 0 To 3
                If IsPointWithinRect(R1V(i), R2) Then
                    Return True
                ElseIf IsPointWithinRect(R2V(i), R1) Then
                    Return True
                End If
            Next

            Return R1.Left <= R2.Right AndAlso R2.Left <= R1.Right AndAlso R1.Top <= R2.Bottom AndAlso R2.Top <= R1.Bottom
        End Function

#End Region

#Region "Distance"
        ''' <summary>
        ''' Euclidean distance as a Double; for example, (0,0) to (3,4) gives 5.
        ''' </summary>
        Public Overloads Shared Function Distance(ByVal P1 As Point, ByVal P2 As Point) As Double
            Return Math.Sqrt(Math.Pow(Math.Abs(P2.X - P1.X), 2) + _
                             Math.Pow(Math.Abs(P2.Y - P1.Y), 2))
        End Function
        Public Overloads Shared Function Distance(ByVal P1 As PointF, ByVal P2 As PointF) As Double
            Return Math.Sqrt(Math.Pow(Math.Abs(P2.X - P1.X), 2) + _
                             Math.Pow(Math.Abs(P2.Y - P1.Y), 2))
        End Function
#End Region

    End Class

End Namespace
