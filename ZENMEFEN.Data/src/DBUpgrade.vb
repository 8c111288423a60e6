' Finds SQL upgrade scripts in a folder, either loose .sql files or entries inside .7z archives,
' whose names start with "version.order", and runs the ones newer than the database's current
' version. Start first settles the current version: the CurrentVersion property, then the
' GetCurrentVersion event, then the DBUpgrades table. It then clears and rebuilds the Upgrades
' index through LoadFolderInfo and AddUpgrade, and returns False if nothing is newer. Otherwise it
' hands the DataMaster and this instance to a DBUpgradeGUI form and copies the outcome back into
' the read-only Update* properties. The shared GetLatestUpgradeVer scans the same folder without
' an instance and checks only the version part of each name.
Imports System.Windows.Forms
Imports SevenZip

Public Class DBUpgrade

#Region "Privates ..."

    ''' <summary>
    ''' Built by each constructor; Start hands it to the GUI, and GetStandardDBVersion reads the
    ''' stored version through it.
    ''' </summary>
    Friend WithEvents DM As DataMaster
    Private SQLUpgradeFolder As String

#End Region

#Region "Friends ..."

    ''' <summary>
    ''' Outer key is the script version and inner key its order; both dictionaries sort ascending,
    ''' so the last key of each is the highest. AddUpgrade is the only code that adds to it.
    ''' </summary>
    Friend Upgrades As New SortedDictionary(Of Integer, SortedDictionary(Of Integer, UpgradeInfo))
    ''' <summary>
    ''' Both fields are set from Start's arguments before the GUI form is created.
    ''' </summary>
    Friend TransactionsLevel As TransactionsLevelEnum
    Friend IsolationLevel As IsolationLevel

#End Region

#Region "Events ..."

    ''' <summary>
    ''' Raised by Start only while CurrentVersion is still negative; a handler that leaves e.Version
    ''' at -1 lets Start fall back to the DBUpgrades table.
    ''' </summary>
    Public Event GetCurrentVersion(ByVal sender As Object, ByVal e As GetVersionEventArgs)

    ''' <summary>
    ''' A negative value means "not known yet" and makes Start look the version up. Start overwrites
    ''' it with the GUI's post-upgrade version.
    ''' </summary>
    Public Property CurrentVersion As Integer
        Get
            Return pCurrentVersion
        End Get
        Set(ByVal value As Integer)
            pCurrentVersion = value
        End Set
    End Property

#End Region


#Region "Constructor ..." '==========================================================================================================

    <Obsolete("Utilizzare la versione che non specifica il timeout (infinito) perchè questa versione supporta la cancellazione asincrona del comando in esecuzione")>
    Public Sub New(ByVal ConnectionString As String, ByVal DataProvider As DataMaster.DataProviderEnum, ByVal CommandTimeout As Integer,
                   ByVal SQLUpgradeFolder As String)
        DM = New DataMaster(ConnectionString, DataProvider, CommandTimeout)
        Me.SQLUpgradeFolder = SQLUpgradeFolder
    End Sub

    ''' <summary>
    ''' Passes 0 for the timeout argument that the obsolete overload takes from its caller.
    ''' </summary>
    Public Sub New(ByVal ConnectionString As String, ByVal DataProvider As DataMaster.DataProviderEnum, ByVal SQLUpgradeFolder As String)
        DM = New DataMaster(ConnectionString, DataProvider, 0)
        Me.SQLUpgradeFolder = SQLUpgradeFolder
    End Sub

#End Region


#Region "Methods ..." '===============================================================================================================

    ''' <summary>
    ''' For example, "12.3.AddIndex.sql" becomes version 12, order 3, description "AddIndex". The
    ''' same version/order pair found twice, say once loose and once in an archive, throws and stops
    ''' the load. Version and Order arrive as strings from the callers and are converted implicitly.
    ''' </summary>
    Private Sub AddUpgrade(ByVal Version As Integer, ByVal Order As Integer, ByVal Description As String, ByVal Filename As String, ByVal PackageFilename As String)
        Dim SD As SortedDictionary(Of Integer, UpgradeInfo)
        If Upgrades.ContainsKey(Version) Then
            SD = Upgrades(Version)
        Else
            SD = New SortedDictionary(Of Integer, UpgradeInfo)
            Upgrades.Add(Version, SD)
        End If

        If SD.ContainsKey(Order) Then
            Throw New DBUpgradeException("Trovati due o più script con versione = " & Version & " e ordine = " & Order & ". Ci deve essere un solo script per versione/ordine!")
        End If

        SD.Add(Order, New UpgradeInfo(Version, Order, Description, PackageFilename, Filename))
    End Sub

    ''' <summary>
    ''' Returns the highest leading number, or 0 when the folder has no .7z or .sql files. Archive
    ''' entries are split with their extension still attached, so an entry "7.sql" passes this
    ''' two-part check. A loose "7.sql" is reduced to "7" and throws.
    ''' </summary>
    Public Overloads Shared Function GetLatestUpgradeVer(ByVal SQLUpgradeFolder As String) As Integer
        Dim D As New IO.DirectoryInfo(SQLUpgradeFolder)
        Dim Archive As IO.FileInfo
        Dim ArchivedFilename As String
        Dim nn() As String
        Dim iii As Integer
        Dim Ver As Integer = 0

        ' Called before any SevenZipExtractor is created in this method.
        SevenZipModule.SetSevenZipLibPath()

        For Each Archive In D.GetFiles("*.7z")
            ' Only the entry names are read; no script is extracted here. Using disposes each
            ' extractor before the next archive is opened.
            Using SevenZipExtractor As New SevenZipExtractor(Archive.FullName)
                For Each ArchivedFilename In SevenZipExtractor.ArchiveFileNames
                    nn = ArchivedFilename.Split("."c)
                    If nn.Length >= 2 Then
                        If IsNumeric(nn(0)) Then
                            iii = nn(0)
                            If iii > Ver Then Ver = iii
                        Else
                            Throw New DBUpgradeException("Nome script di aggiornamento SQL """ & ArchivedFilename & """ contenuto nel package """ & Archive.Name & """ non corretto")
                        End If
                    Else
                        Throw New DBUpgradeException("Nome script di aggiornamento SQL """ & ArchivedFilename & """ contenuto nel package """ & Archive.Name & """ non corretto")
                    End If
                Next
            End Using
        Next

        For Each Archive In D.GetFiles("*.sql")
            ArchivedFilename = IO.Path.GetFileNameWithoutExtension(Archive.Name)
            nn = ArchivedFilename.Split("."c)
            If nn.Length >= 2 Then
                If IsNumeric(nn(0)) Then
                    iii = nn(0)
                    If iii > Ver Then Ver = iii
                Else
                    Throw New DBUpgradeException("Nome script di aggiornamento SQL non corretto: " & Archive.Name)
                End If
            Else
                Throw New DBUpgradeException("Nome script di aggiornamento SQL non corretto: " & Archive.Name)
            End If
        Next

        Return Ver
    End Function

    ''' <summary>
    ''' Needs both the first and second segments to be numeric. The description is only the third
    ''' segment. An archive entry "12.3.sql" keeps its extension, so its description becomes "sql".
    ''' A loose "12.3.Add.More.sql" gets "Add".
    ''' </summary>
    Private Sub LoadFolderInfo()
        Dim D As New IO.DirectoryInfo(SQLUpgradeFolder)
        Dim Archive As IO.FileInfo
        Dim ArchivedFilename As String
        Dim nn() As String

        SevenZipModule.SetSevenZipLibPath()

        For Each Archive In D.GetFiles("*.7z")
            Using SevenZipExtractor As New SevenZipExtractor(Archive.FullName)
                For Each ArchivedFilename In SevenZipExtractor.ArchiveFileNames
                    nn = ArchivedFilename.Split("."c)
                    If nn.Length >= 2 Then
                        If IsNumeric(nn(0)) AndAlso IsNumeric(nn(1)) Then
                            If nn.Length = 2 Then
                                ' For archive entries, Filename is the entry name inside the
                                ' archive and PackageFilename is the archive's full path.
                                AddUpgrade(nn(0), nn(1), "", ArchivedFilename, Archive.FullName)
                            Else
                                AddUpgrade(nn(0), nn(1), nn(2), ArchivedFilename, Archive.FullName)
                            End If
                        Else
                            Throw New DBUpgradeException("Lo script di aggiornamento """ & ArchivedFilename & """ del package """ & Archive.Name & """ non è nominato in modo corretto")
                        End If
                    Else
                        Throw New DBUpgradeException("Lo script di aggiornamento """ & ArchivedFilename & """ del package """ & Archive.Name & """ non è nominato in modo corretto")
                    End If
                Next
            End Using
        Next

        For Each Archive In D.GetFiles("*.sql")
            ArchivedFilename = IO.Path.GetFileNameWithoutExtension(Archive.Name)
            nn = ArchivedFilename.Split("."c)
            If nn.Length >= 2 Then
                If IsNumeric(nn(0)) AndAlso IsNumeric(nn(1)) Then
                    If nn.Length = 2 Then
                        ' Loose scripts store their full path and have no package.
                        AddUpgrade(nn(0), nn(1), "", Archive.FullName, Nothing)
                    Else
                        AddUpgrade(nn(0), nn(1), nn(2), Archive.FullName, Nothing)
                    End If
                Else
                    Throw New DBUpgradeException("Lo script di aggiornamento '" & Archive.Name & "' non è nominato in modo corretto")
                End If
            Else
                Throw New DBUpgradeException("Lo script di aggiornamento '" & Archive.Name & "' non è nominato in modo corretto")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the highest-order script of one version. The indexer throws KeyNotFoundException
    ''' when Version was not loaded. The keys are copied into a list only to reach the last one.
    ''' </summary>
    Public ReadOnly Property LastUpgrade(ByVal Version As Integer) As UpgradeInfo
        Get
            Dim Keys As ArrayList
            Dim SD As SortedDictionary(Of Integer, UpgradeInfo) = Upgrades(Version)
            If SD.Count > 0 Then
                Keys = New ArrayList(SD.Keys)
                Return SD(CInt(Keys(Keys.Count - 1)))
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Picks the highest version, then its highest order. Returns Nothing before anything is loaded
    ''' or after Upgrades is cleared.
    ''' </summary>
    Public ReadOnly Property LastUpgrade As UpgradeInfo
        Get
            Dim Keys As ArrayList
            Dim SD As SortedDictionary(Of Integer, SortedDictionary(Of Integer, UpgradeInfo)) = Upgrades
            If SD.Count > 0 Then
                Keys = New ArrayList(SD.Keys)
                Return LastUpgrade(CInt(Keys(Keys.Count - 1)))
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Yields 0 for an empty index, so Start with any non-negative version returns False when no
    ''' scripts exist.
    ''' </summary>
    Public ReadOnly Property LastUpgradeVersion As Integer
        Get
            Dim UI As UpgradeInfo = LastUpgrade
            If UI IsNot Nothing Then
                Return UI.Version
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Any failure, such as a missing table, a lost connection, or a result CInt cannot convert,
    ''' returns DefaultValue. Start calls it with the default 0, so a failed query makes Start treat
    ''' the database as version 0.
    ''' </summary>
    Public Function GetStandardDBVersion(Optional ByVal DefaultValue As Integer = 0) As Integer
        Try
            Return CInt(DM.ExecuteScalar("SELECT MAX(VersioneDB) FROM DBUpgrades", 0))
        Catch ex As Exception
            Return DefaultValue
        End Try
    End Function

    ''' <summary>
    ''' Holds a form only while Start runs; the Finally block resets it to Nothing.
    ''' </summary>
    Private UI As DBUpgradeGUI

    ''' <exception cref="DBUpgradeException"></exception>
    Public Function Start(ByVal Title As String, Optional ByVal TransactionsLevel As TransactionsLevelEnum = TransactionsLevelEnum.SingleVersions, Optional ByVal IsolationLevel As IsolationLevel = IsolationLevel.Unspecified, Optional ByVal Owner As IWin32Window = Nothing) As Boolean
        Me.TransactionsLevel = TransactionsLevel
        Me.IsolationLevel = IsolationLevel

        ' The sources are tried in a fixed order, and each is used only if the previous one left
        ' the version negative.
        If CurrentVersion < 0 Then
            Dim Args As New GetVersionEventArgs
            Args.Version = -1
            RaiseEvent GetCurrentVersion(Me, Args)
            CurrentVersion = Args.Version
        End If

        If CurrentVersion < 0 Then
            CurrentVersion = GetStandardDBVersion()
        End If

        If CurrentVersion < 0 Then
            Throw New DBUpgradeException("La versione corrente del database non è stata specificata tramite la proprietà CurrentVersion ne fornita dall'evento GetCurrentVersion ne è stato possibile prelevarla dalla tabella standard DBUpgrades con almento il campo VersioneDB int!")
        End If

        ' Upgrades is cleared first, so a second Start on this instance reloads the folder from scratch.
        Upgrades.Clear()
        LoadFolderInfo()
        ' Returning here skips the GUI and leaves the Update* result properties with their earlier
        ' values.
        If CurrentVersion >= LastUpgradeVersion Then Return False

        UI = New DBUpgradeGUI
        UI.DM = DM
        UI.DBUp = Me

        Try
            If Title IsNot Nothing AndAlso Title <> "" Then UI.Text = Title

            ' The form is shown modelessly; an Owner of Nothing is accepted.
            UI.Show(Owner)

            ' Assigns Start's return value without leaving the method, so the results below are
            ' still copied.
            Start = UI.Start(CurrentVersion)

            ' The results are copied only if UI.Start returns normally. If it throws, Finally
            ' still closes and disposes the form, the exception propagates, and CurrentVersion
            ' keeps its pre-upgrade value.
            pUpdateTimeElapsed = UI.UpdateElapsedTime
            CurrentVersion = UI.PostUpdateDBVersion

            pUpdateErr_Exception = UI.Err_Exception
            pUpdateErr_ScriptFilename = UI.Err_ScriptFilename
            pUpdateErr_Command = UI.Err_Command
            pUptadeErr_TimeoutSeconds = UI.Err_TimeoutSeconds
        Finally
            If UI IsNot Nothing Then
                If UI.Visible Then UI.Close()
                UI.Dispose()
                UI = Nothing
            End If
        End Try
    End Function

#End Region


#Region "DBUpgrades subclasses..."

    ''' <summary>
    ''' Describes one script. PackageFilename is Nothing for loose files, and Filename is then a
    ''' full path rather than an archive entry name.
    ''' </summary>
    Public Class UpgradeInfo
        Public Version As Integer
        Public Order As Integer
        Public Description As String
        Public PackageFilename As String
        Public Filename As String

        Public Sub New(ByVal Version As Integer, ByVal Order As Integer, ByVal Description As String, ByVal PackageFilename As String, ByVal Filename As String)
            Me.Version = Version
            Me.Order = Order
            Me.Description = Description
            Me.Filename = Filename
            Me.PackageFilename = PackageFilename
        End Sub

        ''' <summary>
        ''' Parses the name the way LoadFolderInfo does, but without checks. A name with fewer than
        ''' two dot-separated parts throws IndexOutOfRangeException, and non-numeric parts fail the
        ''' implicit conversion.
        ''' </summary>
        Public Sub New(ByVal Filename As String, ByVal PackageFilename As String)
            Dim nn() As String = IO.Path.GetFileNameWithoutExtension(Filename).Split("."c)
            Version = nn(0)
            Order = nn(1)
            If nn.Length > 2 Then
                Description = nn(2)
            Else
                Description = ""
            End If
            Me.Filename = Filename
            Me.PackageFilename = PackageFilename
        End Sub
    End Class


    Public Class DBUpgradeException
        Inherits Exception

        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub

        Public Sub New(ByVal Message As String, ByVal InnerException As Exception)
            MyBase.New(Message, InnerException)
        End Sub
    End Class


    Public Class GetVersionEventArgs
        Inherits EventArgs

        Public Version As Integer
        ''' <summary>
        ''' Friend, so only this assembly creates the args; they start at -1, the "unknown" marker
        ''' Start tests.
        ''' </summary>
        Friend Sub New()
            Me.Version = -1
        End Sub
    End Class

#End Region


#Region "Public Enumerations ..." '===================================================================================================

    ''' <summary>
    ''' Start defaults to SingleVersions.
    ''' </summary>
    Public Enum TransactionsLevelEnum As Integer
        NoTransaction = 0
        SingleCommands = 1
        SingleVersions = 2
        [Global] = 3
        ' Other names of Global used by callers.
        Atomic = [Global]
        tl_GlobalAndGroup = [Global]
    End Enum

#End Region


#Region "Private Variables ..." '=====================================================================================================

    ''' <summary>
    ''' -1 is the "unknown" sentinel that makes Start resolve the version itself.
    ''' </summary>
    Private pCurrentVersion As Integer = -1

    Private pForbidUSE As Boolean = True
    Private pUpdateErr_Exception As Exception = Nothing
    Private pUpdateErr_ScriptFilename As String = ""
    Private pUpdateErr_Command As String
    Private pUptadeErr_TimeoutSeconds As Integer = -1
    Private pUpdateTimeElapsed As New TimeSpan(0)

#End Region


#Region "Public Property ..." '=======================================================================================================

    Public ReadOnly Property UpdateErr_Exception As Exception
        Get
            Return pUpdateErr_Exception
        End Get
    End Property

    Public ReadOnly Property UpdateErr_ScriptFilename As String
        Get
            ' IIf returns Object, which is converted back to String; a Nothing field reads as "".
            Return IIf(pUpdateErr_ScriptFilename Is Nothing, "", pUpdateErr_ScriptFilename)
        End Get
    End Property

    Public ReadOnly Property UpdateErr_Command As String
        Get
            Return IIf(pUpdateErr_Command Is Nothing, "", pUpdateErr_Command)
        End Get
    End Property

    Public ReadOnly Property UptadeErr_TimeoutSeconds As Integer
        Get
            Return pUptadeErr_TimeoutSeconds
        End Get
    End Property

    Public ReadOnly Property UpdateTimeElapsed As TimeSpan
        Get
            Return pUpdateTimeElapsed
        End Get
    End Property

    Public Property ForbidUSE As Boolean
        Get
            Return pForbidUSE
        End Get
        Set(ByVal value As Boolean)
            pForbidUSE = value
        End Set
    End Property

#End Region

End Class
