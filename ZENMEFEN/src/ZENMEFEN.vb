' Holds two small helper types. VersionUpdateInfo pairs a current and a previous version and
' compares them to tell an upgrade from a downgrade. PreferencesInfo exposes a Boolean setting
' kept per assembly, read and written through App.CurrentUserRegKey under the value name
' ShowChangeLogOnUpdates.
Imports System.Windows.Forms
Public Class VersionUpdateInfo
    Public Sub New()

    End Sub
    Public Sub New(CurrentVersion As Version, PreviousVersion As Version)
        Me.CurrentVersion = CurrentVersion
        Me.PreviousVersion = PreviousVersion
    End Sub
    ''' <summary>
    ''' Converts System.Version arguments into the Version type used by this class, so callers can
    ''' pass either kind.
    ''' </summary>
    Public Sub New(CurrentVersion As System.Version, PreviousVersion As System.Version)
        Me.CurrentVersion = New Version(CurrentVersion)
        Me.PreviousVersion = New Version(PreviousVersion)
    End Sub
    Public ReadOnly CurrentVersion As Version
    Public ReadOnly PreviousVersion As Version

    ''' <summary>
    ''' Relies on the comparison operators of that Version type; equal versions give False for both
    ''' IsUpgrade and IsDowngrade.
    ''' </summary>
    ReadOnly Property IsUpgrade As Boolean
        Get
            Return CurrentVersion > PreviousVersion
        End Get
    End Property

    ReadOnly Property IsDowngrade As Boolean
        Get
            Return CurrentVersion < PreviousVersion
        End Get
    End Property
End Class

Public Class PreferencesInfo
    ''' <summary>
    ''' Only code in the same assembly can create instances.
    ''' </summary>
    Friend Sub New()

    End Sub

    ''' <summary>
    ''' Without an argument, the assembly that calls the getter or setter is used, so each assembly
    ''' reads and writes its own setting.
    ''' </summary>
    Property ShowChangeLogOnUpdates As Boolean
        Get
            Return ShowChangeLogOnUpdates(Reflection.Assembly.GetCallingAssembly)
        End Get
        Set(value As Boolean)
            ShowChangeLogOnUpdates(Reflection.Assembly.GetCallingAssembly) = value
        End Set
    End Property

    Property ShowChangeLogOnUpdates(Assembly As Reflection.Assembly) As Boolean
        Get
            ' True is passed as the default value for when no value is stored.
            Return App.CurrentUserRegKey(Assembly).GetValue("ShowChangeLogOnUpdates", True)
        End Get
        Set(value As Boolean)
            App.CurrentUserRegKey(Assembly).SetValue("ShowChangeLogOnUpdates", value)
        End Set
    End Property

End Class
