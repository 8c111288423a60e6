Namespace Drawing2

    ''' <summary>
    ''' Inside ZENMEFEN.Drawing2 this name takes precedence over System.Drawing.PointF, so the PointF
    ''' overloads in Measures use this type. GDI+ calls need the qualified name, as VistaEffects
    ''' does.
    ''' </summary>
    Public Structure PointF
        Implements ICloneable
        Public X As Single
        Public Y As Single

        Public Sub New(ByVal X As Single, ByVal Y As Single)
            Me.X = X : Me.Y = Y
        End Sub

        Public Shared Function FromPoint(ByVal P As Point) As PointF
            Return New PointF(P.X, P.Y)
        End Function

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return New PointF(Me.X, Me.Y)
        End Function
    End Structure

End Namespace
