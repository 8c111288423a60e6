Imports System.Globalization, System.Threading.Thread, System.IO

Namespace Localization
    ''' <summary>
    ''' A simple carrier of language-dependent string using INIFile and Multiculture implementation.
    ''' </summary>
    ''' <remarks>The initial goal of this class was to create a very simple way to store language-dependent strings </remarks>
    Public Class XSlator
        ''' <summary>
        ''' pINI caches the opened file and is cleared whenever CurrentUsedCulture changes, so it
        ''' always belongs to the current file.
        ''' </summary>
        Private BaseFile As FileInfo, pCurrentCulture As CultureInfo, pCurrentUsedCulture As String = Nothing, CultureFile As FileInfo, pINI As INIFile
        Private pThrowsExceptions As Boolean = False
        ''' <summary>A simple carrier of language-dependent string using INIFile and Multiculture implementation.</summary>
        ''' <param name="BaseFilename">The default language filename (base file)</param>
        ''' <param name="CurrentCulture">The current culture to use</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal BaseFilename As String, Optional ByVal CurrentCulture As CultureInfo = Nothing)
            Me.New(New FileInfo(BaseFilename), CurrentCulture)
        End Sub
        ''' <summary>A simple carrier of language-dependent string using INIFile and Multiculture implementation.</summary>
        ''' <param name="BaseFilename">The default language filename (base file)</param>
        ''' <param name="CurrentCulture">The current culture to use</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal BaseFilename As FileInfo, Optional ByVal CurrentCulture As CultureInfo = Nothing)
            Me.BaseFile = BaseFilename
            ' Setting CurrentCulture already probes the disk for culture files; the base file's
            ' existence is checked only afterwards.
            Me.CurrentCulture = CurrentCulture
            ' The base file must exist, because it is the fallback when no culture file is found.
            If Not Me.BaseFile.Exists Then Throw New XSlatorException("The base file """ & BaseFilename.FullName & """ doesn't exists!!!")
        End Sub
        Private Function GetFileInfoByCulture(ByVal Culture As String) As FileInfo
            Dim Path As String = System.IO.Path.GetDirectoryName(BaseFile.FullName)
            Dim FName As String = System.IO.Path.GetFileNameWithoutExtension(BaseFile.FullName)
            Dim Extension As String = System.IO.Path.GetExtension(BaseFile.FullName)
            ' Nothing is treated like "". A base of lang\app.ini with culture "it-IT" gives
            ' lang\app.it-IT.ini, and "" gives the base file itself.
            If (Culture & "") <> "" Then
                Dim Result As New FileInfo(System.IO.Path.Combine(Path, FName & "." & Culture & Extension))
                Return Result
            Else
                Return New FileInfo(System.IO.Path.Combine(Path, FName & Extension))
            End If
        End Function
        ''' <summary>
        ''' "it-IT" gives "it", and "it" stays "it". Names without a hyphen that are longer than two
        ''' characters are cut to two, and the invariant culture gives "".
        ''' </summary>
        Private Shared Function GetNationOnlyCulture(ByVal Culture As CultureInfo) As String
            Dim CultureName As String = Culture.Name
            Dim Index As Integer = CultureName.IndexOf("-")
            If Index > 0 Then
                Return CultureName.Substring(0, Index)
            ElseIf CultureName.Length > 2 Then
                Return CultureName.Substring(0, 2)
            Else
                Return CultureName
            End If
        End Function
        ''' <summary>
        ''' Order is: exact culture file, then language-only file, then "" for the base file. Files
        ''' are checked only when CurrentCulture is set, so a file added later is picked up on the
        ''' next set.
        ''' </summary>
        Private Function GetBestCultureToUse(ByVal DesiredCulture As CultureInfo) As String
            If GetFileInfoByCulture(DesiredCulture.Name).Exists Then
                Return DesiredCulture.Name
            ElseIf GetFileInfoByCulture(GetNationOnlyCulture(DesiredCulture)).Exists Then
                Return GetNationOnlyCulture(DesiredCulture)
            Else
                Return ""
            End If
        End Function
        ''' <summary>Indicates if an exception is thrown when a key is not found (true) or a conventional textual string is returned (false)</summary>
        ''' <value>Default = False</value>
        ''' <returns>Returns the actual mode for key resolution fail</returns>
        ''' <remarks></remarks>
        Public Property ThrowsExceptions() As Boolean
            Get
                Return pThrowsExceptions
            End Get
            Set(ByVal value As Boolean)
                pThrowsExceptions = value
            End Set
        End Property
        ''' <summary>The current culture</summary>
        ''' <value>Pass any acceptable culture string for CultureInfo.GetCultureInfo function or a properly
        ''' set culture info.</value>
        ''' <returns>The current culture object for this process</returns>
        ''' <remarks>This property is initially equals to System.Threading.Thread.CurrentThread.CurrentCulture</remarks>
        Public Property CurrentCulture() As CultureInfo
            Get
                Return pCurrentCulture
            End Get
            Set(ByVal value As CultureInfo)
                ' Nothing falls back to the thread's CurrentCulture, not its CurrentUICulture.
                If value Is Nothing Then value = CurrentThread.CurrentCulture
                pCurrentCulture = value
                CurrentUsedCulture = GetBestCultureToUse(value)
            End Set
        End Property
        ''' <summary>The current used culture name</summary>
        ''' <value>Pass any acceptable culture string defined as above or an empty string for
        '''Default language (Invariant culture)</value>
        ''' <returns>The culture name definition for the language file currently in use</returns>
        ''' <remarks></remarks>
        Public Property CurrentUsedCulture() As String
            Get
                ' Nothing is normalized to "", which selects the base file.
                If pCurrentUsedCulture Is Nothing Then pCurrentUsedCulture = ""
                Return pCurrentUsedCulture
            End Get
            Set(ByVal value As String)
                ' Unlike setting CurrentCulture, this makes no existence check; a name without a
                ' file still yields its path.
                pCurrentUsedCulture = value
                ' Clearing the cache makes INI open the new culture's file on next access.
                pINI = Nothing
            End Set
        End Property
        ''' <summary>Returns current used language filename</summary>
        ''' <returns>Returns an existent language filename or the base file if no language file found for the selected culture.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property CurrentUsedFilename() As String
            Get
                Return GetFileInfoByCulture(CurrentUsedCulture).FullName
            End Get
        End Property
        Public ReadOnly Property INI() As INIFile
            Get
                If pINI Is Nothing Then pINI = New INIFile(CurrentUsedFilename)
                Return pINI
            End Get
        End Property
        ''' <summary>Return true if key is present in INI file</summary>
        ''' <param name="Key">The key to check</param>
        ''' <returns>If the key is not found on the current used INI file returns false, otherwise
        ''' returns true</returns>
        ''' <remarks></remarks>
        Public Function ContainsKey(ByVal Key As String) As Boolean
            ' Only the STRINGS section of the current file is searched. A key missing there is not
            ' looked up in the base file.
            Return INI.IsKeyPresent("STRINGS", Key)
        End Function
        ''' <summary>Returns a string from the current used language file</summary>
        ''' <param name="Key">The language resource key</param>
        ''' <returns>Returns the language string or an error message that can be a conventional textual
        ''' string like [Key]</returns>
        ''' <remarks></remarks>
        Public Function GetString(ByVal Key As String) As String
            ' With ThrowsExceptions False, a missing key is returned in brackets, so key Title
            ' gives "[Title]".
            If INI.IsKeyPresent("STRINGS", Key) Then
                Return INI("STRINGS", Key)
            Else
                If pThrowsExceptions Then
                    Throw New XSlatorKeyNotFoundException(CurrentUsedFilename, Key)
                Else
                    Return String.Format("[{0}]", Key)
                End If
            End If
        End Function
    End Class

End Namespace
