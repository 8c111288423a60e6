Namespace Geo
    ''' <summary>
    ''' Coordinate in degrees, minutes and seconds (DMS)
    ''' </summary>
    Public Structure DMS
        Public Value As Double
        Public Coordinate As CoordinateEnum
        Public Sub New(ByVal Degrees As Double, ByVal Coordinate As CoordinateEnum)
            Value = Degrees
            Me.Coordinate = Coordinate
        End Sub

        Public Overloads Function ToString(ByVal HemisphereRepresentation As HemisphereRepresentationEnum, Optional ByVal DecimalsOfSeconds As Integer = 2) As String
            Dim a As Double = Math.Abs(Value), d As Integer = CInt(Math.Floor(a)), m As Integer = CInt(Math.Floor((a - d) * 60))
            Dim s As String = String.Format("{0}° {1}' {2:N" & DecimalsOfSeconds & "}""", d, m, (a - d - m / 60) * 3600)
            Return FormatHemisphere(s, Value, Coordinate, HemisphereRepresentation)
        End Function

        Friend Shared Function FormatHemisphere(ByVal Text As String, ByVal Value As Double, ByVal Coordinate As CoordinateEnum, ByVal HemisphereRepresentation As HemisphereRepresentationEnum) As String
            If HemisphereRepresentation = HemisphereRepresentationEnum.Hemisphere Then
                Return If(Coordinate = CoordinateEnum.Latitude, If(Value >= 0, "N", "S"), If(Value >= 0, "E", "W")) & " " & Text
            End If
            Return If(Value < 0, "-", "") & Text
        End Function
    End Structure

    ''' <summary>
    ''' Coordinate in degrees and decimal minutes (DM)
    ''' </summary>
    Public Structure DM
        Public Value As Double
        Public Coordinate As CoordinateEnum
        Public Sub New(ByVal Degrees As Double, ByVal Coordinate As CoordinateEnum)
            Value = Degrees
            Me.Coordinate = Coordinate
        End Sub

        Public Overloads Function ToString(ByVal HemisphereRepresentation As HemisphereRepresentationEnum, Optional ByVal DecimalsOfMinutes As Integer = 4) As String
            Dim a As Double = Math.Abs(Value), d As Integer = CInt(Math.Floor(a))
            Return DMS.FormatHemisphere(String.Format("{0}° {1:N" & DecimalsOfMinutes & "}'", d, (a - d) * 60), Value, Coordinate, HemisphereRepresentation)
        End Function
    End Structure
End Namespace
