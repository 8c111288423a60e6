' Provides geographic helpers built on GeoCoordinate: a DD value that formats one decimal-degree
' coordinate with a hemisphere letter or a sign, extension methods that project a point a given
' distance along a course on a spherical Earth, and area types that test whether a point lies
' inside. Every distance offset and accuracy-point helper goes through GetDestination, and
' GeoRect's certain-containment test uses those accuracy points, so changing the projection
' changes both distance conversions and containment results. The GeoCoordinate ToString overloads
' fill in a hemisphere style and a decimal count, then hand off to the overload that formats
' latitude followed by longitude.
Imports System.Device.Location
Imports System.Runtime.CompilerServices

Namespace Geo
    ''' <summary>
    ''' Contiene un valore in coordinata decimale/decimale (DD)
    ''' </summary>
    Public Structure DD
        ''' <summary>
        ''' Signed decimal degrees; the sign alone decides the hemisphere letter and is dropped in
        ''' hemisphere-style output.
        ''' </summary>
        Public Degrees As Double
        Public Coordinate As CoordinateEnum
        Public Sub New(ByVal Degrees As Double, ByVal Coordinate As CoordinateEnum)
            MyClass.Degrees = Degrees
            MyClass.Coordinate = Coordinate
        End Sub

        Public ReadOnly Property Hemisphere() As Char
            Get
                ' Zero counts as N or E, and any Coordinate value other than Latitude is treated
                ' as a longitude.
                Select Case Coordinate
                    Case CoordinateEnum.Latitude
                        Return IIf(MyClass.Degrees >= 0, "N", "S")
                    Case Else 'CoordinateEnum.Longitude
                        Return IIf(MyClass.Degrees >= 0, "E", "W")
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Hemisphere style prints the letter and the absolute value, while decimal style keeps the
        ''' sign; for example, latitude -12.5 with 4 decimals gives "S 12.5000°" or "-12.5000°". The
        ''' N format uses the current culture's separators.
        ''' </summary>
        Public Overloads Function ToString(ByVal HemisphereRepresentation As HemisphereRepresentationEnum, Optional ByVal DecimalsOfMinutes As Integer = 4) As String
            Select Case HemisphereRepresentation
                Case HemisphereRepresentationEnum.Hemisphere
                    ' The format item is built at run time, so DecimalsOfMinutes 4 yields "{1:N4}"
                    ' here.
                    Return String.Format("{0} {1:N" & DecimalsOfMinutes & "}°", Hemisphere(), Math.Abs(MyClass.Degrees))
                Case Else 'decimals
                    Return String.Format("{0:N" & DecimalsOfMinutes & "}°", MyClass.Degrees)
            End Select
        End Function

        ''' <summary>
        ''' The parameterless form uses hemisphere letters and the default of 4 decimals.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return ToString(HemisphereRepresentationEnum.Hemisphere)
        End Function

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            ' Only a boxed DD matches; any other type, including a derived or convertible one, is
            ' unequal.
            If (obj Is Nothing OrElse Not (obj.GetType() Is GetType(DD))) Then
                Return False
            Else
                Dim stObject = CType(obj, DD)
                ' Doubles are compared exactly with no tolerance, so values that differ only by
                ' rounding are unequal.
                Return (MyClass.Degrees = stObject.Degrees AndAlso
                        MyClass.Coordinate = stObject.Coordinate)
            End If
        End Function

        Public Overrides Function GetHashCode() As Integer
            ' Equal field pairs always give equal hashes, which keeps the hash consistent with
            ' Equals.
            Return MyClass.Degrees.GetHashCode() Xor
                MyClass.Coordinate.GetHashCode()
        End Function

        Public Shared Operator =(ByVal left As DD, ByVal right As DD) As Boolean
            Return left.Equals(right)
        End Operator

        Public Shared Operator <>(ByVal left As DD, ByVal right As DD) As Boolean
            Return Not left = right
        End Operator
    End Structure

    Public Module Extensions
        ''' <summary>
        ''' Mean Earth radius in metres, so every Distance argument below is in metres and the Earth
        ''' is modelled as a sphere.
        ''' </summary>
        Friend Const EarthRadius As Double = 6371000.0

        ''' <summary>
        ''' Restituisce il punto nella direzione Course alla distanza Distance dal punto Point
        ''' </summary>
        <Extension()> _
        Public Function GetDestination(ByVal Point As GeoCoordinate, ByVal Distance As Double, ByVal Course As Double) As GeoCoordinate
            Dim LatRad, LonRad, RouteRad As Double
            LatRad = Point.Latitude * (Math.PI / 180)
            LonRad = Point.Longitude * (Math.PI / 180)
            RouteRad = Course * (Math.PI / 180)
            ' Angular distance d = Distance / EarthRadius, and the new latitude is asin(sin φ·cos
            ' d + cos φ·sin d·cos θ). For example, 111195 m from latitude 0 with course 0 gives d
            ' ≈ 0.017453 rad, so the latitude becomes asin(0.017452) ≈ 1°.
            Dim CurrentDestinationLatRad As Double = Math.Asin( _
                        Math.Sin(LatRad) * Math.Cos(Distance / EarthRadius) + _
                        Math.Cos(LatRad) * Math.Sin(Distance / EarthRadius) * Math.Cos(RouteRad))
            ' The longitude offset is found with atan2, which keeps the correct quadrant for any
            ' course, and is then added to the start longitude.
            Dim CurrentDestinationLonRad As Double = LonRad + Math.Atan2( _
                        Math.Sin(RouteRad) * Math.Sin(Distance / EarthRadius) * Math.Cos(LatRad), _
                        Math.Cos(Distance / EarthRadius) - Math.Sin(LatRad) * Math.Sin(CurrentDestinationLatRad))
            Dim Result As New GeoCoordinate(CurrentDestinationLatRad * (180 / Math.PI), CurrentDestinationLonRad * (180 / Math.PI))
            ' Only the two accuracies and the requested course are carried over; the other
            ' GeoCoordinate properties of the result keep their defaults.
            Result.HorizontalAccuracy = Point.HorizontalAccuracy
            Result.VerticalAccuracy = Point.VerticalAccuracy
            Result.Course = Course
            Return Result
        End Function

        ''' <summary>
        ''' Restituisce il punto situato ad est alla distanza Distance dal punto Point
        ''' </summary>
        <Extension()> _
        Public Function AddLongitudeDistance(ByVal Point As GeoCoordinate, ByVal Distance As Double) As GeoCoordinate
            ' A course of 90° points east. A negative Distance makes sin d negative, so the point
            ' moves west instead.
            Return GetDestination(Point, Distance, 90.0#)
        End Function

        ''' <summary>
        ''' Restituisce il punto situato a nord alla distanza Distance dal punto Point
        ''' </summary>
        <Extension()> _
        Public Function AddLatitudeDistance(ByVal Point As GeoCoordinate, ByVal Distance As Double) As GeoCoordinate
            ' A course of 0° points north, and a negative Distance moves the point south.
            Return GetDestination(Point, Distance, 0.0#)
        End Function

        ''' <summary>
        ''' Verifica che il punto Point sia all'interno dell'area Area
        ''' </summary>
        <Extension()> _
        Public Function IsInArea(ByVal Point As GeoCoordinate, ByVal Area As GeoArea) As Boolean
            Return Area.IsInside(Point)
        End Function

        ''' <summary>
        ''' Verifica che "certamente" il punto Point sia all'interno dell'area Area (cioè nemmeno la distanza dall'area pari ai metri di accuratezza lo rendono fuori dell'area)
        ''' </summary>
        <Extension()> _
        Public Function IsCertainlyInArea(ByVal Point As GeoCoordinate, ByVal Area As GeoArea) As Boolean
            Return Area.IsCertainlyInside(Point)
        End Function

        ''' <summary>
        ''' Restituisce la differenza in gradi di latitudine equivalente dal punto Point alla distanza verticale VerticalDistance
        ''' </summary>
        <Extension()> _
        Public Function DistanceToLatitudeDegreesAtPoint(ByVal Point As GeoCoordinate, ByVal VerticalDistance As Double) As Double
            ' Converts metres to degrees by projecting and subtracting; at the equator, 111195 m
            ' gives about 1°.
            Return AddLatitudeDistance(Point, VerticalDistance).Latitude - Point.Latitude
        End Function

        ''' <summary>
        ''' Restituisce la differenza in gradi di longitudine equivalente dal punto Point alla distanza orizzontale HorizontalDistance
        ''' </summary>
        <Extension()> _
        Public Function DistanceToLongitudeDegreesAtPoint(ByVal Point As GeoCoordinate, ByVal HorizontalDistance As Double) As Double
            ' Longitude degrees per metre grow with latitude: 111195 m east at 60° gives about 2°,
            ' since cos 60° = 0.5. The great-circle path also drifts slightly south.
            Return AddLongitudeDistance(Point, HorizontalDistance).Longitude - Point.Longitude
        End Function

        <Extension()> _
        Public Function LeftAccuracyPoint(ByVal Point As GeoCoordinate) As GeoCoordinate
            ' Negative distance, so the result lies HorizontalAccuracy metres to the west.
            Return AddLongitudeDistance(Point, -Point.HorizontalAccuracy)
        End Function

        <Extension()> _
        Public Function RightAccuracyPoint(ByVal Point As GeoCoordinate) As GeoCoordinate
            Return AddLongitudeDistance(Point, Point.HorizontalAccuracy)
        End Function

        <Extension()> _
        Public Function TopAccuracyPoint(ByVal Point As GeoCoordinate) As GeoCoordinate
            ' The horizontal accuracy is also used for the north and south offsets;
            ' VerticalAccuracy plays no part in these four points.
            Return AddLatitudeDistance(Point, Point.HorizontalAccuracy)
        End Function

        <Extension()> _
        Public Function BottomAccuracyPoint(ByVal Point As GeoCoordinate) As GeoCoordinate
            Return AddLatitudeDistance(Point, -Point.HorizontalAccuracy)
        End Function

        ''' <summary>
        ''' Restituisce la rappresentazione sotto forma di stringa delle coordinate geografiche del punto Point
        ''' </summary>
        ''' <param name="Notation">Rappresentazione da utilizzare</param>
        ''' <param name="HemisphereRepresentation">Rappresentazione dell'emisfero</param>
        ''' <param name="Decimals">Decimali da utilizzare</param>
        <Extension()> _
        Public Function ToString(ByVal Point As GeoCoordinate,
                                           ByVal Notation As CoordinateNotationEnum,
                                           ByVal HemisphereRepresentation As HemisphereRepresentationEnum, ByVal Decimals As Integer) As String
            ' Latitude is formatted before longitude, separated by one space, and each part
            ' receives the same Decimals value.
            Select Case Notation
                Case CoordinateNotationEnum.DMS
                    Return String.Format("{0} {1}", New DMS(Point.Latitude, CoordinateEnum.Latitude).ToString(HemisphereRepresentation, Decimals), New DMS(Point.Longitude, CoordinateEnum.Longitude).ToString(HemisphereRepresentation, Decimals))
                Case CoordinateNotationEnum.DM
                    Return String.Format("{0} {1}", New DM(Point.Latitude, CoordinateEnum.Latitude).ToString(HemisphereRepresentation, Decimals), New DM(Point.Longitude, CoordinateEnum.Longitude).ToString(HemisphereRepresentation, Decimals))
                Case CoordinateNotationEnum.DD
                    Return String.Format("{0} {1}", New DD(Point.Latitude, CoordinateEnum.Latitude).ToString(HemisphereRepresentation, Decimals), New DD(Point.Longitude, CoordinateEnum.Longitude).ToString(HemisphereRepresentation, Decimals))
                Case Else
                    Throw New ArgumentOutOfRangeException("Notation not valid (" & Notation.ToString & ")")
            End Select
        End Function

        ''' <summary>
        ''' Restituisce la rappresentazione sotto forma di stringa delle coordinate geografiche del punto Point
        ''' </summary>
        ''' <param name="Notation">Rappresentazione da utilizzare</param>
        ''' <param name="HemisphereRepresentation">Rappresentazione dell'emisfero</param>
        <Extension()> _
        Public Function ToString(ByVal Point As GeoCoordinate, ByVal Notation As CoordinateNotationEnum, ByVal HemisphereRepresentation As HemisphereRepresentationEnum) As String
            ' The defaults are 2 for DMS, 4 for DM and 6 for DD. Any other notation leaves
            ' Decimals at 0, and the overload below then throws.
            Dim Decimals As Integer
            Select Case Notation
                Case CoordinateNotationEnum.DMS
                    Decimals = 2
                Case CoordinateNotationEnum.DM
                    Decimals = 4
                Case CoordinateNotationEnum.DD
                    Decimals = 6
            End Select
            Return ToString(Point, Notation, HemisphereRepresentation, Decimals)
        End Function

        ''' <summary>
        ''' Restituisce la rappresentazione sotto forma di stringa delle coordinate geografiche del punto Point
        ''' </summary>
        ''' <param name="Notation">Rappresentazione da utilizzare</param>
        <Extension()> _
        Public Function ToString(ByVal Point As GeoCoordinate, ByVal Notation As CoordinateNotationEnum) As String
            ' Hemisphere letters are the default here, and the string helpers below rely on this
            ' overload.
            Return ToString(Point, Notation, HemisphereRepresentationEnum.Hemisphere)
        End Function

        <Extension()> _
        Public Function ToDMSString(ByVal Point As GeoCoordinate) As String
            Return ToString(Point, CoordinateNotationEnum.DMS)
        End Function

        <Extension()> _
        Public Function ToDMString(ByVal Point As GeoCoordinate) As String
            Return ToString(Point, CoordinateNotationEnum.DM)
        End Function

        <Extension()> _
        Public Function ToDDString(ByVal Point As GeoCoordinate) As String
            Return ToString(Point, CoordinateNotationEnum.DD)
        End Function
    End Module

    ''' <summary>
    ''' Template base: the public IsInside and IsCertainlyInside only forward to the protected
    ''' abstract checks that each shape supplies.
    ''' </summary>
    Public MustInherit Class GeoArea
        Protected MustOverride Function InternalIsInside(ByVal Point As GeoCoordinate) As Boolean
        Protected MustOverride Function InternalIsCertainlyInside(ByVal Point As GeoCoordinate) As Boolean

        Public Function IsInside(ByVal Point As GeoCoordinate) As Boolean
            Return InternalIsInside(Point)
        End Function

        ''' <summary>
        ''' Verifica che "sicuramente" il punto Point sia all'interno dell'area
        ''' </summary>
        Public Function IsCertainlyInside(ByVal Point As GeoCoordinate) As Boolean
            Return InternalIsCertainlyInside(Point)
        End Function
    End Class

    Public Class GeoCircle
        Inherits GeoArea

        Public Center As GeoCoordinate
        Public Radius As Double

        Public Sub New(ByVal Center As GeoCoordinate, ByVal Radius As Double)
            MyClass.Center = Center
            MyClass.Radius = Radius
        End Sub

        Protected Overrides Function InternalIsInside(ByVal Point As System.Device.Location.GeoCoordinate) As Boolean
            ' GetDistanceTo returns metres, so Radius is in metres, and a point exactly on the rim
            ' counts as inside.
            Return Point.GetDistanceTo(Center) <= Radius
        End Function

        Protected Overrides Function InternalIsCertainlyInside(ByVal Point As System.Device.Location.GeoCoordinate) As Boolean
            ' The radius is shrunk by the point's accuracy. For example, with a radius of 100, an
            ' accuracy of 30 and a distance of 75, the check is 75 ≤ 70, which is false even
            ' though the point is inside.
            Return Point.GetDistanceTo(Center) <= Radius - Point.HorizontalAccuracy
        End Function
    End Class

    Public Class GeoRect
        Inherits GeoArea

        ''' <summary>
        ''' Edges are in degrees: North and South are latitudes, West and East are longitudes.
        ''' </summary>
        Public North As Double
        Public South As Double
        Public West As Double
        Public East As Double

        Public Sub New(ByVal North As Double, ByVal South As Double, ByVal West As Double, ByVal East As Double)
            MyClass.North = North
            MyClass.South = South
            MyClass.West = West
            MyClass.East = East
        End Sub

        ''' <summary>
        ''' Setting two opposite corners fills all four edges, so the other two corners follow from
        ''' them.
        ''' </summary>
        Public Sub New(ByVal NorthWestPoint As GeoCoordinate, ByVal SouthEastPoint As GeoCoordinate)
            MyClass.NorthWestPoint = NorthWestPoint
            MyClass.SouthEastPoint = SouthEastPoint
        End Sub

        Public Property NorthWestPoint As GeoCoordinate
            Get
                ' Each read builds a new GeoCoordinate, and each setter moves two edges at once.
                Return New GeoCoordinate(North, West)
            End Get
            Set(value As GeoCoordinate)
                North = value.Latitude
                West = value.Longitude
            End Set
        End Property

        Public Property NorthEastPoint As GeoCoordinate
            Get
                Return New GeoCoordinate(North, East)
            End Get
            Set(value As GeoCoordinate)
                North = value.Latitude
                East = value.Longitude
            End Set
        End Property

        Public Property SouthEastPoint As GeoCoordinate
            Get
                Return New GeoCoordinate(South, East)
            End Get
            Set(value As GeoCoordinate)
                South = value.Latitude
                East = value.Longitude
            End Set
        End Property

        Public Property SouthWestPoint As GeoCoordinate
            Get
                Return New GeoCoordinate(South, West)
            End Get
            Set(value As GeoCoordinate)
                South = value.Latitude
                West = value.Longitude
            End Set
        End Property

        Protected Overrides Function InternalIsInside(ByVal Point As GeoCoordinate) As Boolean
            ' Bounds are inclusive. The test needs South ≤ North and West ≤ East, because
            ' otherwise no point can satisfy it.
            Return Point.Latitude <= North AndAlso Point.Latitude >= South AndAlso _
                    Point.Longitude >= West AndAlso Point.Longitude <= East
        End Function

        Protected Overrides Function InternalIsCertainlyInside(ByVal Point As GeoCoordinate) As Boolean
            ' The point is certainly inside only if it stays inside after being shifted by its
            ' accuracy north, south, west and east.
            Return InternalIsInside(Point.TopAccuracyPoint) AndAlso InternalIsInside(Point.BottomAccuracyPoint) AndAlso
                    InternalIsInside(Point.LeftAccuracyPoint) AndAlso InternalIsInside(Point.RightAccuracyPoint)
        End Function
    End Class
End Namespace
