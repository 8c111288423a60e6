' Length keeps a distance as one Int64 count, where one unit is a hundredth of a millimeter.
' Constructors, the From factories and the unit setters multiply a Decimal by the factor for its
' unit and round the result to a whole count. Getters and GetValue divide the count back into the
' requested unit. Arithmetic, comparison and equality work directly on the count, and widening
' conversions from numbers treat the value as a raw count. ToString picks a display unit from the
' size of the count and passes it to the unit overload, which formats the value it gets from
' GetValue.
Imports System.Runtime.InteropServices


''' <summary>
''' Length [mm]
''' </summary>
<StructLayout(LayoutKind.Sequential)> _
Public Structure Length
    ''' <summary>
    ''' The only state of the structure, and every operator and property works through it. A default
    ''' Length, such as an uninitialised field, has a count of 0 and equals Zero.
    ''' </summary>
    Friend nm As Int64

    ''' <summary>
    ''' By these factors one base unit is a hundredth of a millimeter: 1 mm is 100 units, 1 m is
    ''' 100000 units and 1 km is 100000000 units.
    ''' </summary>
    Public Const NmPerKm As Int64 = 100000000
    Public Const NmPerHm As Int64 = 10000000
    Public Const NmPerDam As Int64 = 1000000
    Public Const NmPerM As Int64 = 100000
    Public Const NmPerDm As Int64 = 10000
    Public Const NmPerCm As Int64 = 1000
    Public Const NmPerMm As Int64 = 100
    ''' <summary>
    ''' A micrometer is a tenth of a unit, so this factor is fractional. Keeping it as a Decimal
    ''' makes 0.1 exact, which lets multiplication and division by it stay exact.
    ''' </summary>
    Public Const NmPerμm As Decimal = 0.1D

    Public Shared ReadOnly Zero As New Length(0)
    ''' <summary>
    ''' The widest counts Int64 allows. The Nanometers getter multiplies by 10000, so it overflows
    ''' for these and for any count beyond about 9.2e14.
    ''' </summary>
    Public Shared ReadOnly MaxValue As New Length(System.Int64.MaxValue)
    Public Shared ReadOnly MinValue As New Length(System.Int64.MinValue)

#Region " Constructor"

    Public Sub New(ByVal nm As Int64)
        Me.nm = nm
    End Sub

    Public Sub New(ByVal Length As Decimal, ByVal Unit As LengthUnit)
        ' Getnm rounds to the nearest whole count with ties to even and throws OverflowException
        ' if the product does not fit in Int64.
        Me.nm = Getnm(Length, Unit)
    End Sub

#End Region


    ' + operator
    Public Function Add(ByVal Length As Length) As Length
        ' GetValue(LengthUnit.nm) returns the count unchanged as a Decimal, so CLng gives the same
        ' count back and the result matches the + operator.
        Return New Length(Me.nm + CLng(Length.GetValue(LengthUnit.nm)))
    End Function

    Public Function Add(ByVal Length As Decimal, ByVal Unit As LengthUnit) As Length
        ' The Decimal is rounded to a whole count before it is added. For example, Add(1.005, mm)
        ' gives 100.5, which rounds to 100 with ties to even, so it adds 100 units.
        Return New Length(Me.nm + CLng(New Length(Length, Unit).GetValue(LengthUnit.nm)))
    End Function

    Public Function Subtract(ByVal Length As Length) As Length
        Return New Length(Me.nm - CLng(Length.GetValue(LengthUnit.nm)))
    End Function

    Public Function Subtract(ByVal Length As Decimal, ByVal Unit As LengthUnit) As Length
        ' Same rounding as in Add: the amount is turned into a whole count first, and then it is
        ' subtracted.
        Return New Length(Me.nm - CLng(New Length(Length, Unit).GetValue(LengthUnit.nm)))
    End Function


    ' Creates a new Length object, with the specified value
    Public Shared Function FromNm(ByVal Nm As Int64) As Length
        Return New Length(Nm)
    End Function

    ' Creates a new Length object, with the specified value
    Public Shared Function Fromμm(ByVal μm As Decimal) As Length
        ' Values below half a unit vanish. For example, 2.5 μm times 0.1 gives 0.25, which stores
        ' 0.
        Return New Length(μm, LengthUnit.μm)
    End Function

    ' Creates a new Length object, with the specified value
    Public Shared Function FromMm(ByVal mm As Decimal) As Length
        Return New Length(mm, LengthUnit.mm)
    End Function

    ' Creates a new Length object, with the specified value
    Public Shared Function FromCm(ByVal cm As Decimal) As Length
        Return New Length(cm, LengthUnit.cm)
    End Function

    ' Creates a new Length object, with the specified value
    Public Shared Function FromDm(ByVal dm As Decimal) As Length
        Return New Length(dm, LengthUnit.dm)
    End Function

    ' Creates a new Length object, with the specified value
    Public Shared Function FromM(ByVal m As Decimal) As Length
        Return New Length(m, LengthUnit.m)
    End Function

    ' Creates a new Length object, with the specified value
    Public Shared Function FromDam(ByVal dam As Decimal) As Length
        Return New Length(dam, LengthUnit.dam)
    End Function

    ' Creates a new Length object, with the specified value
    Public Shared Function FromHm(ByVal hm As Decimal) As Length
        Return New Length(hm, LengthUnit.hm)
    End Function

    ' Creates a new Length object, with the specified value
    Public Shared Function FromKm(ByVal km As Decimal) As Length
        Return New Length(km, LengthUnit.Km)
    End Function

#Region " Properties "

    Public Property Nanometers() As Int64
        Get
            ' One base unit is a hundredth of a millimeter, 1000000 \ NmPerMm = 10000 nanometers.
            Return nm * (1000000 \ NmPerMm)
        End Get
        Set(ByVal Nanometers As Int64)
            ' The value is divided in Decimal before CLng rounds with ties to even, so 15000 nm
            ' gives 1.5 and stores 2, and 25000 nm gives 2.5 and also stores 2.
            nm = CLng(CDec(Nanometers) / (1000000 \ NmPerMm))
        End Set
    End Property

    Public Property Micrometers() As Decimal
        Get
            ' Decimal division is exact here: a count of 12345 gives 123450 μm.
            Return CDec(nm) / NmPerμm
        End Get
        Set(ByVal Micrometers As Decimal)
            ' Setters round to whole units with ties to even, so 5 μm (0.5 units) stores 0.
            nm = CLng(Micrometers * NmPerμm)
        End Set
    End Property

    Public Property Millimeters() As Decimal
        Get
            Return CDec(nm) / NmPerMm
        End Get
        Set(ByVal Millimeters As Decimal)
            nm = CLng(Millimeters * NmPerMm)
        End Set
    End Property

    Public Property Centimeters() As Decimal
        Get
            Return CDec(nm) / NmPerCm
        End Get
        Set(ByVal Centimeters As Decimal)
            nm = CLng(Centimeters * NmPerCm)
        End Set
    End Property

    Public Property Decimeters() As Decimal
        Get
            Return CDec(nm) / NmPerDm
        End Get
        Set(ByVal Decimeters As Decimal)
            nm = CLng(Decimeters * NmPerDm)
        End Set
    End Property

    Public Property Meters() As Decimal
        Get
            Return CDec(nm) / NmPerM
        End Get
        Set(ByVal Meters As Decimal)
            nm = CLng(Meters * NmPerM)
        End Set
    End Property

    Public Property Decameters() As Decimal
        Get
            Return CDec(nm) / NmPerDam
        End Get
        Set(ByVal Decameters As Decimal)
            nm = CLng(Decameters * NmPerDam)
        End Set
    End Property

    Public Property Hectometers() As Decimal
        Get
            Return CDec(nm) / NmPerHm
        End Get
        Set(ByVal Hectometers As Decimal)
            nm = CLng(Hectometers * NmPerHm)
        End Set
    End Property

    Public Property Kilometers() As Decimal
        Get
            ' The division is Decimal and exact, so a count of 12345 returns 0.00012345 km.
            Return CDec(nm) / NmPerKm
        End Get
        Set(ByVal Kilometers As Decimal)
            ' Large factors magnify small inputs before rounding. For example, 0.000000015 km
            ' times 100000000 gives 1.5, which stores 2.
            nm = CLng(Kilometers * NmPerKm)
        End Set
    End Property

    Public ReadOnly Property IsZero() As Boolean
        Get
            Return nm = 0
        End Get
    End Property

#End Region

#Region " Shared functions "

    Public Overloads Function GetValue(ByVal Unit As LengthUnit) As Decimal
        Select Case Unit
            ' The count is returned as it is, with no division, so this path loses no precision
            ' even for counts beyond the 15 to 17 digits a Double keeps.
            Case LengthUnit.nm : Return nm
            ' The μm factor is a Decimal, so that path divides in Decimal. The others divide two
            ' Int64 values with /, which gives a Double, so they keep only Double precision before
            ' CDec. The properties above divide in Decimal instead.
            Case LengthUnit.μm : Return CDec(nm / NmPerμm)
            Case LengthUnit.mm : Return CDec(nm / NmPerMm)
            Case LengthUnit.cm : Return CDec(nm / NmPerCm)
            Case LengthUnit.dm : Return CDec(nm / NmPerDm)
            Case LengthUnit.m : Return CDec(nm / NmPerM)
            Case LengthUnit.dam : Return CDec(nm / NmPerDam)
            Case LengthUnit.hm : Return CDec(nm / NmPerHm)
            Case LengthUnit.Km : Return CDec(nm / NmPerKm)
            ' Any LengthUnit value outside the listed cases throws, with the parameter name
            ' "Unit".
            Case Else : Throw New ArgumentException("Unit " & Unit.ToString & " not known", "Unit")
        End Select
    End Function

    ' Return the length in the given unit, with the given number of decimals
    Public Overloads Function GetValue(ByVal Unit As LengthUnit, ByVal RoundToNDecimals As Integer) As Decimal
        ' Decimal.Round uses ties to even by default, so 1.125 rounded to 2 decimals gives 1.12.
        ' RoundToNDecimals must lie between 0 and 28, or Decimal.Round throws.
        Return Decimal.Round(Me.GetValue(Unit), RoundToNDecimals)
    End Function

    ''' <summary>
    ''' Conversions from a unit value into a count pass through here: the constructor, the From
    ''' factories, Add, Subtract, Convert and the widening operators. CType from Decimal to Int64
    ''' rounds with ties to even and throws OverflowException when the value is out of range.
    ''' </summary>
    Public Shared Function Getnm(ByVal Length As Decimal, ByVal Unit As LengthUnit) As Int64
        Select Case Unit
            Case LengthUnit.nm : Return CType(Length, Int64)
            Case LengthUnit.μm : Return CType(Length * NmPerμm, Int64)
            Case LengthUnit.mm : Return CType(Length * NmPerMm, Int64)
            Case LengthUnit.cm : Return CType(Length * NmPerCm, Int64)
            Case LengthUnit.dm : Return CType(Length * NmPerDm, Int64)
            Case LengthUnit.m : Return CType(Length * NmPerM, Int64)
            Case LengthUnit.dam : Return CType(Length * NmPerDam, Int64)
            Case LengthUnit.hm : Return CType(Length * NmPerHm, Int64)
            Case LengthUnit.Km : Return CType(Length * NmPerKm, Int64)
            Case Else : Throw New ArgumentException("Unit " & Unit.ToString & " not known", "Unit")
        End Select
    End Function

    ''' <summary>
    ''' Conversão de medidas de comprimento.
    ''' </summary>
    ''' <param name="SourceLength">Medida a ser convertida</param>
    ''' <param name="SourceUnit">Unidade de origem.</param>
    ''' <param name="DestUnit">Unidade para o qual será convertido.</param>
    Public Shared Function Convert(ByVal SourceLength As Decimal, ByVal SourceUnit As LengthUnit, ByVal DestUnit As LengthUnit) As Decimal
        ' The source value is rounded to a whole count before it is converted. For example,
        ' Convert(1.234567, m, mm) gives 123456.7, which rounds to 123457 and returns 1234.57.
        Return New Length(SourceLength, SourceUnit).GetValue(DestUnit)
    End Function

#End Region

#Region " Operator "

    Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
        ' Only another Length can compare equal; Nothing or any other type gives False.
        If TypeOf obj Is Length Then
            Return (Me.nm = CType(obj, Length).nm)
        Else
            Return False
        End If
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' The hash comes from the same count that Equals compares, so lengths that are equal
        ' always hash alike.
        Return nm.GetHashCode
    End Function

    Public Shared Operator =(ByVal left As Length, ByVal right As Length) As Boolean
        ' Passing right to Equals boxes it, and the TypeOf check then succeeds. The result is the
        ' same as comparing the counts.
        Return left.Equals(right)
    End Operator

    Public Shared Operator <>(ByVal left As Length, ByVal right As Length) As Boolean
        Return Not left.Equals(right)
    End Operator

    Public Shared Operator +(ByVal A As Length, ByVal B As Length) As Length
        Return New Length(A.nm + B.nm)
    End Operator

    Public Shared Operator -(ByVal A As Length, ByVal B As Length) As Length
        Return New Length(A.nm - B.nm)
    End Operator

    Public Shared Operator /(ByVal A As Length, ByVal B As Length) As Length
        ' Long / Long is a Double division, and CLng rounds the ratio to the nearest whole number
        ' with ties to even. For example, counts 1000 and 300 give 3.33, which stores 3. A zero
        ' divisor gives Infinity or NaN, and CLng throws OverflowException for those.
        Return New Length(CLng(A.nm / B.nm))
    End Operator

    Public Shared Operator /(ByVal A As Length, ByVal B As Long) As Length
        Return New Length(CLng(A.nm / B))
    End Operator

    Public Shared Operator /(ByVal A As Length, ByVal B As Integer) As Length
        Return New Length(CLng(A.nm / B))
    End Operator

    Public Shared Operator /(ByVal A As Length, ByVal B As Short) As Length
        Return New Length(CLng(A.nm / B))
    End Operator

    Public Shared Operator /(ByVal A As Length, ByVal B As Byte) As Length
        Return New Length(CLng(A.nm / B))
    End Operator

    Public Shared Operator /(ByVal A As Length, ByVal B As Single) As Length
        ' Long / Single yields a Single, so the quotient keeps only about seven significant digits
        ' before CLng rounds it.
        Return New Length(CLng(A.nm / B))
    End Operator

    Public Shared Operator /(ByVal A As Length, ByVal B As Double) As Length
        Return New Length(CLng(A.nm / B))
    End Operator

    Public Shared Operator /(ByVal A As Length, ByVal B As Decimal) As Length
        ' Long / Decimal divides in Decimal, so a zero divisor throws DivideByZeroException
        ' instead of producing Infinity.
        Return New Length(CLng(A.nm / B))
    End Operator

    Public Shared Operator \(ByVal A As Length, ByVal B As Length) As Length
        ' Integer division truncates toward zero, so counts 1000 and 300 give 3, and -1000 and 300
        ' give -3. A zero count in B throws DivideByZeroException.
        Return New Length(A.nm \ B.nm)
    End Operator

    Public Shared Operator Mod(ByVal A As Length, ByVal B As Length) As Length
        ' The sign of the remainder follows A, so counts -1000 and 300 give -100. A zero count in
        ' B throws DivideByZeroException.
        Return New Length(A.nm Mod B.nm)
    End Operator

    Public Shared Operator <(ByVal A As Length, ByVal B As Length) As Boolean
        Return (A.nm < B.nm)
    End Operator

    Public Shared Operator >(ByVal A As Length, ByVal B As Length) As Boolean
        Return (A.nm > B.nm)
    End Operator

    Public Shared Operator <=(ByVal A As Length, ByVal B As Length) As Boolean
        Return (A.nm <= B.nm)
    End Operator

    Public Shared Operator >=(ByVal A As Length, ByVal B As Length) As Boolean
        Return (A.nm >= B.nm)
    End Operator

#Region " Assignment from primitive "

    Public Shared Widening Operator CType(ByVal v As Byte) As Length
        ' Every widening conversion takes the number as a raw count, not as millimeters. For
        ' example, a value of 5 becomes 5 units, which is 0.05 mm.
        Return New Length(CType(v, Decimal), LengthUnit.nm)
    End Operator

    Public Shared Widening Operator CType(ByVal v As SByte) As Length
        Return New Length(CType(v, Decimal), LengthUnit.nm)
    End Operator

    Public Shared Widening Operator CType(ByVal v As Short) As Length
        Return New Length(CType(v, Decimal), LengthUnit.nm)
    End Operator

    Public Shared Widening Operator CType(ByVal v As UShort) As Length
        Return New Length(CType(v, Decimal), LengthUnit.nm)
    End Operator

    Public Shared Widening Operator CType(ByVal v As Integer) As Length
        Return New Length(CType(v, Decimal), LengthUnit.nm)
    End Operator

    Public Shared Widening Operator CType(ByVal v As UInteger) As Length
        Return New Length(CType(v, Decimal), LengthUnit.nm)
    End Operator

    Public Shared Widening Operator CType(ByVal v As Long) As Length
        Return New Length(CType(v, Decimal), LengthUnit.nm)
    End Operator

    Public Shared Widening Operator CType(ByVal v As ULong) As Length
        ' A ULong above Int64.MaxValue fits in a Decimal, but Getnm then throws OverflowException.
        Return New Length(CType(v, Decimal), LengthUnit.nm)
    End Operator

    Public Shared Widening Operator CType(ByVal v As Decimal) As Length
        Return New Length(v, LengthUnit.nm)
    End Operator

    Public Shared Widening Operator CType(ByVal v As Single) As Length
        Return New Length(CType(v, Decimal), LengthUnit.nm)
    End Operator

    Public Shared Widening Operator CType(ByVal v As Double) As Length
        ' CType from Double to Decimal throws for NaN, for infinities and for magnitudes beyond
        ' the range of Decimal. Fractional values round with ties to even, so 2.5 gives 2.
        Return New Length(CType(v, Decimal), LengthUnit.nm)
    End Operator

#End Region

#End Region

#Region " ToString "

    Public Overrides Function ToString() As String
        ' The branches compare the count against the factors: 1234 units shows as 12,340.0 μm and
        ' 250000 as 250.00 cm. Every negative length falls into this first branch and is shown in
        ' micrometers.
        If (nm < NmPerCm) Then
            Return ToString(LengthUnit.μm, 1)        ' 0,0..9.990,0 μm
        ElseIf (nm < NmPerDm) Then
            Return ToString(LengthUnit.μm, 1)       ' 10.000,0..99.990,0 μm
        ElseIf (nm < NmPerM) Then
            Return ToString(LengthUnit.mm, 2)       ' 1,00..999,99 mm
        ElseIf (nm < NmPerDam) Then
            Return ToString(LengthUnit.cm, 2)       ' 1,00..999,99 cm
        ElseIf (nm < NmPerKm) Then
            Return ToString(LengthUnit.m, 2)         ' 1,00..999,99 m
        Else
            ' Counts of NmPerKm (1 km) and above are shown in kilometers.
            Return ToString(LengthUnit.Km, 2)       ' km
        End If
    End Function

    Public Overloads Function ToString(ByVal Unit As LengthUnit, ByVal RoundToNDecimals As Integer) As String
        Select Case Unit
            ' The raw count is shown with no decimals, whatever RoundToNDecimals says. The N
            ' format inserts the group and decimal separators of the current culture.
            Case LengthUnit.nm : Return String.Format("{0:N0} nm", Me.nm)
            Case LengthUnit.μm : Return String.Format("{0:N" & RoundToNDecimals & "} μm", Me.GetValue(LengthUnit.μm))
            Case LengthUnit.mm : Return String.Format("{0:N" & RoundToNDecimals & "} mm", Me.GetValue(LengthUnit.mm))
            Case LengthUnit.cm : Return String.Format("{0:N" & RoundToNDecimals & "} cm", Me.GetValue(LengthUnit.cm))
            Case LengthUnit.dm : Return String.Format("{0:N" & RoundToNDecimals & "} dm", Me.GetValue(LengthUnit.dm))
            Case LengthUnit.m : Return String.Format("{0:N" & RoundToNDecimals & "} m", Me.GetValue(LengthUnit.m))
            Case LengthUnit.dam : Return String.Format("{0:N" & RoundToNDecimals & "} dam", Me.GetValue(LengthUnit.dam))
            Case LengthUnit.hm : Return String.Format("{0:N" & RoundToNDecimals & "} hm", Me.GetValue(LengthUnit.hm))
            Case LengthUnit.Km : Return String.Format("{0:N" & RoundToNDecimals & "} km", Me.GetValue(LengthUnit.Km))
            ' A unit outside the listed cases does not throw here. It formats the raw count with
            ' the requested decimals and the label nm.
            Case Else : Return String.Format("{0:N" & RoundToNDecimals & "} nm", Me.nm)
        End Select
    End Function

#End Region

End Structure
