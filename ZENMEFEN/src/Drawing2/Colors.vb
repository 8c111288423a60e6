Namespace Drawing2

    Public Class Colors

        ''' <summary>Blend of Color1 and Color2: Amount 0 gives Color1, 1 gives Color2</summary>
        Public Shared Function Mix(ByVal Color1 As Color, ByVal Color2 As Color, ByVal Amount As Single) As Color
            Return Mix(Color1, Color2, Amount, CInt(Color1.A + (CInt(Color2.A) - Color1.A) * Amount))
        End Function

        Public Shared Function Mix(ByVal Color1 As Color, ByVal Color2 As Color, ByVal Amount As Single, ByVal Alpha As Integer) As Color
            Dim Blend = Function(a As Byte, b As Byte) CInt(Math.Max(0, Math.Min(255, a + (CInt(b) - a) * Amount)))
            Return Color.FromArgb(Math.Max(0, Math.Min(255, Alpha)), Blend(Color1.R, Color2.R), Blend(Color1.G, Color2.G), Blend(Color1.B, Color2.B))
        End Function

        ''' <summary>Color with its components multiplied by Factor (above 1 lighter, below 1 darker)</summary>
        Public Shared Function ChangeBrightness(ByVal Color As Color, ByVal Factor As Single) As Color
            Dim Scale = Function(c As Byte) CInt(Math.Max(0, Math.Min(255, c * Factor)))
            Return Color.FromArgb(Color.A, Scale(Color.R), Scale(Color.G), Scale(Color.B))
        End Function

    End Class

End Namespace
