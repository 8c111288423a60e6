'Class meant to manage Version data
''' <summary>
''' Represents the application version
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class Version
    Implements IComparable

    '''<summary>
    '''The major version value
    '''</summary>
    '''<remarks>This value is shared for versionning system (1= beta, 2= first release)</remarks>
    Public Major As Integer
    '''<summary>
    '''The minor version value
    '''</summary>
    '''<remarks>Minor should be raised for significant improvement in the product</remarks>
    Public Minor As Integer

    '''<summary>
    '''The buld version value
    '''</summary>
    '''<remarks>Deprecated? it should be incremented with any specilal version released in a short time as may be used in a beta</remarks>
    Public Build As Integer

    '''<summary>
    '''The revisio value
    '''</summary>
    '''<remarks>Revision should be incremented every change in the versioned object. so if anything --> +1
    '''Firts release is alwayws minor 1</remarks>
    Public Revision As Integer

    ''' <summary>
    ''' Splits on '.' and needs at least two parts. For example, "3.2" gives Major 3 and Minor 2,
    ''' leaving Build and Revision at 0. "1.2.3.4.5" is accepted and its fifth part is ignored. A
    ''' part that is not numeric makes CInt throw, and a Nothing string fails at Split.
    ''' </summary>
    Public Sub New(ByVal VersionString As String)
        '전달된 스트링을 parse 함
        Dim str() As String = VersionString.Split("."c)
        If str.Length < 2 Then
            Throw New Exception("Version should be from 2 to 4 numbers separated by '.'. The string that couldn't be evalueted was: " + VersionString)
        Else
            Major = CInt(str(0))
            Minor = CInt(str(1))
            If str.Length > 2 Then Build = CInt(str(2))
            If str.Length > 3 Then Revision = CInt(str(3))
        End If

    End Sub
    ''' <summary>
    ''' Copies all four fields as they are. System.Version reports Build and Revision as -1 when
    ''' they were not given, and those -1 values are kept here.
    ''' </summary>
    Public Sub New(ByVal Version As System.Version)
        Major = Version.Major
        Minor = Version.Minor
        Revision = Version.Revision
        Build = Version.Build
    End Sub
    Public Sub New(ByVal Major As Integer, ByVal Minor As Integer, ByVal Build As Integer, ByVal Revision As Integer)
        Me.Major = Major
        Me.Minor = Minor
        Me.Build = Build
        Me.Revision = Revision
    End Sub
    Public Sub New(ByVal Major As Integer, ByVal Minor As Integer, ByVal Build As Integer)
        Me.Major = Major
        Me.Minor = Minor
        Me.Build = Build
        Me.Revision = 0
    End Sub
    ''' <summary>
    ''' Build and Revision stay at the Integer default of 0.
    ''' </summary>
    Public Sub New(ByVal Major As Integer, ByVal Minor As Integer)
        Me.Major = Major
        Me.Minor = Minor
    End Sub
    Public Sub SwapBuildRevision()
        Dim TmpSwap As Integer = Build
        Build = Revision
        Revision = TmpSwap
    End Sub
    Public Overrides Function ToString() As String
        Return String.Format("{0}.{1}.{2}.{3}", Major, Minor, Build, Revision)
    End Function
    Public Shared Function Parse(ByVal VersionStr As String) As Version
        Return New Version(VersionStr)
    End Function
    ''' <summary>
    ''' Any exception from the string constructor, including a Nothing string or a non-numeric part,
    ''' becomes False. On failure, Result keeps whatever it held before.
    ''' </summary>
    Public Shared Function TryParse(ByVal VersionStr As String, ByRef Result As ZENMEFEN.Version) As Boolean
        Try
            Result = New ZENMEFEN.Version(VersionStr)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Every operator calls CompareTo on one operand. A Nothing operand on the calling side throws,
    ''' while a Nothing argument compares as smaller.
    ''' </summary>
    Public Shared Operator <(ByVal v1 As Version, ByVal v2 As Version) As Boolean
        Return v1.CompareTo(v2) < 0
    End Operator
    Public Shared Operator >(ByVal v1 As Version, ByVal v2 As Version) As Boolean
        Return v1.CompareTo(v2) > 0
    End Operator
    Public Shared Operator <(ByVal v1 As Version, ByVal v2 As System.Version) As Boolean
        Return v1.CompareTo(v2) < 0
    End Operator
    Public Shared Operator >(ByVal v1 As Version, ByVal v2 As System.Version) As Boolean
        Return v1.CompareTo(v2) > 0
    End Operator
    ''' <summary>
    ''' With System.Version on the left, CompareTo is called on v2 and the sign is flipped: v1 &lt;
    ''' v2 holds when v2 compares greater than v1.
    ''' </summary>
    Public Shared Operator <(ByVal v1 As System.Version, ByVal v2 As Version) As Boolean
        Return v2.CompareTo(v1) > 0
    End Operator
    Public Shared Operator >(ByVal v1 As System.Version, ByVal v2 As Version) As Boolean
        Return v2.CompareTo(v1) < 0
    End Operator

    Public Shared Operator <=(ByVal v1 As Version, ByVal v2 As Version) As Boolean
        Return v1.CompareTo(v2) <= 0
    End Operator
    Public Shared Operator >=(ByVal v1 As Version, ByVal v2 As Version) As Boolean
        Return v1.CompareTo(v2) >= 0
    End Operator
    Public Shared Operator <=(ByVal v1 As Version, ByVal v2 As System.Version) As Boolean
        Return v1.CompareTo(v2) <= 0
    End Operator
    Public Shared Operator >=(ByVal v1 As Version, ByVal v2 As System.Version) As Boolean
        Return v1.CompareTo(v2) >= 0
    End Operator
    Public Shared Operator <=(ByVal v1 As System.Version, ByVal v2 As Version) As Boolean
        Return v2.CompareTo(v1) >= 0
    End Operator
    Public Shared Operator >=(ByVal v1 As System.Version, ByVal v2 As Version) As Boolean
        Return v2.CompareTo(v1) <= 0
    End Operator

    ''' <summary>
    ''' Equality is by value through CompareTo, so two separate instances with equal parts are =.
    ''' Nothing = Nothing throws, because CompareTo is called on the left operand.
    ''' </summary>
    Public Shared Operator =(ByVal v1 As Version, ByVal v2 As Version) As Boolean
        Return v1.CompareTo(v2) = 0
    End Operator
    Public Shared Operator <>(ByVal v1 As Version, ByVal v2 As Version) As Boolean
        Return v1.CompareTo(v2) <> 0
    End Operator
    Public Shared Operator =(ByVal v1 As Version, ByVal v2 As System.Version) As Boolean
        Return v1.CompareTo(v2) = 0
    End Operator
    Public Shared Operator <>(ByVal v1 As Version, ByVal v2 As System.Version) As Boolean
        Return v1.CompareTo(v2) <> 0
    End Operator
    Public Shared Operator =(ByVal v1 As System.Version, ByVal v2 As Version) As Boolean
        Return v2.CompareTo(v1) = 0
    End Operator
    Public Shared Operator <>(ByVal v1 As System.Version, ByVal v2 As Version) As Boolean
        Return v2.CompareTo(v1) <> 0
    End Operator

    ''' <summary>
    ''' Accepts Nothing, this type, System.Version or String, and turns the last two into this type
    ''' before comparing. The exact GetType match means a subclass of this type is not matched and
    ''' raises NotSupportedException.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim OtherVersion As Version
        If obj Is Nothing Then
            Return 1
        ElseIf obj.[GetType]() Is GetType(Version) Then
            OtherVersion = CType(obj, Version)
        ElseIf obj.[GetType]() Is GetType(System.Version) Then
            Dim TempVersion As System.Version = CType(obj, System.Version)
            ' A System.Version built from two parts carries -1 for Build and Revision. So
            ' System.Version 1.2 compares smaller than this type's 1.2, whose Build and Revision
            ' are 0.
            OtherVersion = New Version(TempVersion.Major, TempVersion.Minor, TempVersion.Build, TempVersion.Revision)
        ElseIf obj.[GetType]() Is GetType(String) Then
            ' The string is parsed by the same rules as the string constructor, so a malformed
            ' string throws instead of comparing.
            OtherVersion = New Version(CStr(obj))
        Else
            Throw New NotSupportedException("Not permitted to compare a ZENMEFEN.Version class with a " + obj.[GetType]().FullName)
        End If
        ' Parts are compared in the order Major, Minor, Build, Revision, stopping at the first
        ' difference. The result is negative when this instance is smaller. For example, 1.4
        ' against 1.10 is decided by Minor: 10 > 4, so the result is -1.
        If OtherVersion.Major > Major Then
            Return -1
        ElseIf OtherVersion.Major < Major Then
            Return 1
        End If

        If OtherVersion.Minor > Minor Then
            Return -1
        ElseIf OtherVersion.Minor < Minor Then
            Return 1
        End If

        If OtherVersion.Build > Build Then
            Return -1
        ElseIf OtherVersion.Build < Build Then
            Return 1
        End If
        If OtherVersion.Revision > Revision Then
            Return -1
        ElseIf OtherVersion.Revision < Revision Then
            Return 1
        End If

        ' Reached only when all four parts are equal.
        Return 0
    End Function


End Class
