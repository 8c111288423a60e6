' Resolves file-system locations for the application. It finds the Excel executable through the
' registry, building the CLSID lookup from the Excel.Application ProgID and its LocalServer32
' command line. It also picks temp file names that do not collide with existing files. The
' remaining properties wrap the standard Windows special folders. Nothing is stored between calls.
Imports Microsoft.Win32
Imports System.ComponentModel

Namespace Info
Public NotInheritable Class FileSystem

    Private Sub New()
    End Sub

    Public Shared Function ExcelApplicationPath() As String
        Dim RegKey As RegistryKey = Nothing
        Try
            ' The key is opened read-only (ExecuteKey rights). Its default value holds the COM
            ' class ID that the next lookup is built from.
            RegKey = Registry.LocalMachine.OpenSubKey("Software\Classes\Excel.Application\CLSID", RegistryKeyPermissionCheck.Default, Security.AccessControl.RegistryRights.ExecuteKey)
            If RegKey Is Nothing Then Throw New NotSupportedException("Microsoft Excel non installato")
            Dim _CLSID As String = CStr(RegKey.GetValue(Nothing, ""))
            If (_CLSID = String.Empty) Then Throw New NotSupportedException("Microsoft Excel non registrato correttamente nel PC (1)")
            ' The first key is closed before RegKey is reused, so the Finally block only has to
            ' close the second one.
            RegKey.Close()

            ' The default value of LocalServer32 is the command line used to start the COM server,
            ' possibly quoted and followed by switches.
            RegKey = Registry.LocalMachine.OpenSubKey("Software\Classes\CLSID\" + _CLSID + "\LocalServer32", RegistryKeyPermissionCheck.Default, Security.AccessControl.RegistryRights.ExecuteKey)
            If RegKey Is Nothing Then Throw New NotSupportedException("Microsoft Excel non registrato correttamente nel PC (2)")
            Dim Path As String = CStr(RegKey.GetValue(Nothing, ""))
            If (Path = String.Empty) Then Throw New NotSupportedException("Microsoft Excel non registrato correttamente nel PC (3)")

            Dim P As Integer = Path.IndexOf("/")
            ' Everything from the first "/" is dropped, then the result is trimmed and unquoted.
            ' For example, "C:\X\EXCEL.EXE" /automation becomes C:\X\EXCEL.EXE.
            If (P >= 0) Then Path = Path.Substring(0, P)
            Path = Path.Trim
            If Path.StartsWith("""") AndAlso Path.EndsWith("""") Then Path = Path.Substring(1, Path.Length - 2)
            If Not IO.File.Exists(Path) Then Throw New NotSupportedException("Microsoft Excel è stato cancellato senza essere disinstallato")

            Return Path
        Catch ex As NotSupportedException
            ' NotSupportedException passes through unchanged, while any other error is wrapped.
            ' Callers therefore only ever see NotSupportedException.
            Throw
        Catch ex As Exception
            Throw New NotSupportedException("Percorso di Microsoft Excel non trovato", ex)
        Finally
            ' This runs on success and on every throw, closing whichever key is still open.
            If (RegKey IsNot Nothing) Then RegKey.Close()
        End Try
    End Function
    Public Shared Function GetTempFilename(ByVal Filename As String, ByVal EnsureUnique As Boolean) As String
        Dim Directory = FileIO.SpecialDirectories.Temp
        If EnsureUnique Then
            Dim I As Integer = 0
            Dim Result As String
            Dim Label = IO.Path.GetFileNameWithoutExtension(Filename)
            Dim Extension = IO.Path.GetExtension(Filename)
            Do
                ' The first attempt carries no suffix, then " (1)", " (2)" and so on. For example,
                ' if report.xlsx exists, the result is report (1).xlsx. The file is only checked
                ' for existence, never created.
                Result = IO.Path.Combine(Directory, Label + If(I > 0, " (" + I.ToString + ")", "") + Extension)
                If Not IO.File.Exists(Result) Then Exit Do
                I += 1
            Loop
            Return Result
        Else
            ' Without EnsureUnique, an existing file with the same name is not checked for.
            Return IO.Path.Combine(Directory, Filename)
        End If
    End Function


    ''' <summary>Restituisce la cartella "Application Data" (anche noto come "Documenti and Settings") di solito assegnato al computer</summary>
    ''' <remarks>Potrebbe non essere specificatamente riservata al solo utente corrente</remarks>
    Public Shared ReadOnly Property MyAppAllUsersApplicationData() As String
        Get
            Dim Path As String = FileIO.SpecialDirectories.AllUsersApplicationData()
            Dim P As Integer = Path.LastIndexOf(System.IO.Path.DirectorySeparatorChar)
            Return Path.Substring(0, P)
        End Get
    End Property
    ''' <summary>Restituisce la cartella "Application Data" (anche noto come Documenti and Settings") riservato all'utente corrente</summary>
    Public Shared ReadOnly Property MyAppCurrentUsersApplicationData() As String
        Get
            Dim Path As String = FileIO.SpecialDirectories.CurrentUserApplicationData()
            Dim P As Integer = Path.LastIndexOf(IO.Path.DirectorySeparatorChar)
            ' The same trimming as above, applied to the per-user roaming folder, so data survives
            ' version changes.
            Return Path.Substring(0, P)
        End Get
    End Property

    ''' <remarks>Potrebbe non essere specificatamente riservata al solo utente corrente</remarks>
    ''' <seealso cref="SpecialDirectories.AllUsersApplicationData"/>
    Public Shared ReadOnly Property AllUsersApplicationData() As String
        Get
            ' This returns the machine-wide root folder, without the company, product and version
            ' subfolders added by the properties above.
            Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        End Get
    End Property

    ''' <seealso cref="SpecialDirectories.CurrentUserApplicationData"/>
    Public Shared ReadOnly Property CurrentUserApplicationData() As String
        Get
            ' This returns the roaming per-user root, with no application subfolders.
            Return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        End Get
    End Property
    ''' <seealso cref="SpecialDirectories.CurrentUserLocalApplicationData"/>
    Public Shared ReadOnly Property CurrentUserLocalApplicationData() As String
        Get
            ' This returns the non-roaming per-user folder, which stays on the current machine.
            Return Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        End Get
    End Property

    Public Shared ReadOnly Property ProgramFiles() As String
        Get
            'Usare “ProgramFilesDir” per le applicazioni a 32 bit (e compatibilità). Restituirà per ambiente a 64 bit “C:\Program Files (x86)”
            'Usare “ProgramW6432Dir” per 64 bit on x64 e “ProgramFilesDir” per 32 bit on x64
            Return Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        End Get
    End Property
    Public Shared ReadOnly Property ProgramFilesX86() As String
        Get
            ' This is the 32-bit program folder, independent of the bitness of the running
            ' process.
            Return Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86)
        End Get
    End Property

End Class
End Namespace
