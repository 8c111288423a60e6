''' <summary>
''' Marks the last version of an assembly whose settings were not versioned (read by App.GetLastNonVersionedVersion).
''' </summary>
<AttributeUsage(AttributeTargets.Assembly)>
Public Class AssemblyLastNonVersionedVersionAttribute
    Inherits Attribute
    Public ReadOnly Property Version As Version

    Public Sub New(ByVal Version As String)
        Me.Version = New Version(Version)
    End Sub
End Class
