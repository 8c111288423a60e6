''' <summary>
''' Tracks, per assembly, whether the running build differs from the one last recorded in the
''' registry, and builds "what's new" change lists from an embedded change log. GetVersionUpdate
''' reads the stored "Version" value under HKEY_CURRENT_USER\Software\&lt;assembly name&gt;,
''' compares it with the assembly's file version, and writes the new value when they differ. It
''' caches the resulting pair per assembly, so only the first call in a process touches the
''' registry. GetAssemblyChanges combines that pair with the CHANGES.VER resource, filtered to the
''' versions between the two.
''' </summary>
Public NotInheritable Class App

    ''' <summary>
    ''' The cache holds the first comparison for each assembly: after that call the registry already
    ''' stores the new version, and a fresh read would see no change.
    ''' </summary>
    Private Shared VersionUpdates As New Dictionary(Of Reflection.Assembly, VersionUpdateInfo)
    Public Shared ReadOnly Preferences As New PreferencesInfo

    Private Sub New()
    End Sub

    ''' <summary>
    ''' CreateSubKey opens the key or creates it if absent. The key name comes from the assembly's
    ''' simple name, e.g. "Software\MyTool".
    ''' </summary>
    Public Shared Function CurrentUserRegKey(ByVal Assembly As System.Reflection.Assembly) As Microsoft.Win32.RegistryKey
        Dim Name As String = "Software\" + Assembly.GetName.Name
        Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey(Name)
    End Function
    Public Shared Function CurrentUserRegKey() As Microsoft.Win32.RegistryKey
        ' GetCallingAssembly names the key after the assembly that calls this overload, not after
        ' this library.
        Return CurrentUserRegKey(System.Reflection.Assembly.GetCallingAssembly)
    End Function

    Public Shared Function LocalMachineUserRegKey(ByVal Assembly As System.Reflection.Assembly) As Microsoft.Win32.RegistryKey
        Dim Name As String = "Software\" + Assembly.GetName.Name
        Return Microsoft.Win32.Registry.LocalMachine.CreateSubKey(Name)
    End Function
    Public Shared Function LocalMachineUserRegKey() As Microsoft.Win32.RegistryKey
        Return LocalMachineUserRegKey(System.Reflection.Assembly.GetCallingAssembly)
    End Function

    Private Shared Function ReadVersionUpdate(ByVal Assembly As System.Reflection.Assembly, DefaultVersion As Version) As VersionUpdateInfo

        'Cerco la versione precedente
        Dim RegKey As Microsoft.Win32.RegistryKey = CurrentUserRegKey(Assembly)
        ' A missing value comes back as an empty string, which is then replaced by DefaultVersion.
        Dim Value As String = CStr(RegKey.GetValue("Version", System.String.Empty))
        Dim OldVersion As Version = Nothing
        If (Value = String.Empty) Then Value = DefaultVersion.ToString
        If Not Version.TryParse(Value, OldVersion) Then OldVersion = DefaultVersion

        Dim NewVersion As Version = Version.Parse(SHA.GetAssemblyVersion(Assembly).FileVersion)
        ' Any difference, including a lower version, overwrites the stored value. Equal versions
        ' leave the registry untouched.
        If (OldVersion <> NewVersion) Then
            'Aggiorno la versione
            RegKey.SetValue("Version", NewVersion.ToString)
        End If
        Return New VersionUpdateInfo(NewVersion, OldVersion)
    End Function
    Public Shared Function GetVersionUpdate(ByVal Assembly As Reflection.Assembly) As VersionUpdateInfo
        If VersionUpdates.ContainsKey(Assembly) Then
            Return VersionUpdates(Assembly)
        Else
            ' The default is the version from the last non-versioned attribute, so installs that
            ' never wrote a "Version" value are treated as coming from that version.
            Dim Value = ReadVersionUpdate(Assembly, GetLastNonVersionedVersion(Assembly))
            VersionUpdates.Add(Assembly, Value)
            Return Value
        End If
    End Function
    Public Shared Function GetVersionUpdate() As VersionUpdateInfo
        Return GetVersionUpdate(Reflection.Assembly.GetCallingAssembly)
    End Function


    Public Shared Function GetChangeLog(Optional ByVal DefaultModuleName As String = Nothing) As ZENMEFEN.ChangeLog.ChangeLogInfo
        Return GetChangeLog(System.Reflection.Assembly.GetCallingAssembly, DefaultModuleName)
    End Function
    Public Shared Function GetChangeLog(ByVal Assembly As System.Reflection.Assembly, Optional ByVal DefaultModuleName As String = Nothing) As ZENMEFEN.ChangeLog.ChangeLogInfo
        For Each Resource As String In Assembly.GetManifestResourceNames
            ' Only the first resource whose name ends with CHANGES.VER, ignoring case, is loaded.
            ' When none matches, the function returns Nothing.
            If (Resource.EndsWith("CHANGES.VER", StringComparison.CurrentCultureIgnoreCase)) Then
                Return ZENMEFEN.ChangeLog.ChangeLogInfo.LoadStream(Assembly.GetManifestResourceStream(Resource), DefaultModuleName)
            End If
        Next
        Return Nothing
    End Function

    Public Shared Function GetAssemblyChanges() As ChangeLog.ChangeLogInfo
        Return GetAssemblyChanges(System.Reflection.Assembly.GetCallingAssembly, Nothing)
    End Function
    Public Shared Function GetAssemblyChanges(ByVal DefaultModuleName As String) As ChangeLog.ChangeLogInfo
        Return GetAssemblyChanges(System.Reflection.Assembly.GetCallingAssembly, DefaultModuleName)
    End Function
    Public Shared Function GetAssemblyChanges(ByVal Assembly As System.Reflection.Assembly, ByVal DefaultModuleName As String) As ChangeLog.ChangeLogInfo
        Dim VersionUpdate As VersionUpdateInfo = GetVersionUpdate(Assembly)
        ' Nothing means "nothing to show". It is returned when there is no upgrade, no change log,
        ' or no entries in range.
        If Not VersionUpdate.IsUpgrade Then Return Nothing

        Dim Changes As ChangeLog.ChangeLogInfo = GetChangeLog(Assembly, DefaultModuleName)
        If Changes Is Nothing Then Return Nothing

        ' The change log is narrowed to entries between the previously recorded version and the
        ' current one.
        Changes = Changes.FilterByVersion(VersionUpdate.PreviousVersion, VersionUpdate.CurrentVersion)
        If (Changes.Count = 0) Then
            Return Nothing
        Else
            Return Changes
        End If
    End Function


    Public Shared Function GetLastNonVersionedVersion() As Version
        Return GetLastNonVersionedVersion(System.Reflection.Assembly.GetCallingAssembly)
    End Function
    Public Shared Function GetLastNonVersionedVersion(ByVal Assembly As System.Reflection.Assembly) As Version
        Dim LastVersionAttributes() As Object = Assembly.GetCustomAttributes(GetType(AssemblyLastNonVersionedVersionAttribute), True)
        If LastVersionAttributes Is Nothing OrElse LastVersionAttributes.Length = 0 _
            OrElse LastVersionAttributes(0).GetType IsNot GetType(AssemblyLastNonVersionedVersionAttribute) Then

            Return New Version("0.0.0.0")
        Else
            Return CType(LastVersionAttributes(0), AssemblyLastNonVersionedVersionAttribute).Version
        End If
    End Function

End Class
