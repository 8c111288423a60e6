' Holds the application settings, reading each one by key with a fallback default through
' DB.GetConfig or DB.GetConfigBoolean when constructed and caching it in a private field. Each
' property setter updates its field and then writes the new value back under the same key through
' DB.SetConfig, so getters only ever return the cached values. Dates are kept as tick counts, and
' hours and times are parsed and formatted with a fixed en-US culture, so the stored text does not
' vary with the Windows locale. After loading, the constructor checks the documents folder,
' creating the default folder or falling back to it with a warning.
Imports ZENMEFEN.ZLib
Imports ZENMEFEN.WinForms.ZLib
Imports ZENMEFEN.WinForms

Public Class ConfigInfo

    ''' <summary>
    ''' Recomputed on each read as a folder named after Custom.SoftwareName under the user's
    ''' Documents folder.
    ''' </summary>
    Private ReadOnly Property DefaultDocumentsFolderPath As String
        Get
            Return IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, Custom.SoftwareName)
        End Get
    End Property

    ''' <summary>
    ''' Pins the decimal separator to a dot, so 12.5 is written and parsed the same way on a machine
    ''' whose locale uses a comma.
    ''' </summary>
    Private Shared enUSCulture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.GetCultureInfo("en-US")

    Sub New()
        ' Every field is loaded before the folder check at the end, because that check may call
        ' the DocumentsFolderPath setter.
        pIgnoreUpdateVersion = DB.GetConfig("IgnoreUpdateVersion", "")
        pCheckUpdatesAtStartup = DB.GetConfigBoolean("CheckUpdatesAtStartup", True)
        pAutoDetectAtStart = DB.GetConfigBoolean("AutoDetectAtStart", True)
        pEnableDHCP = DB.GetConfigBoolean("EnableDHCP", True)
        pAutoDetectPenDrive = DB.GetConfigBoolean("AutoDetectPenDrive", True)
        pAutoSync = DB.GetConfigBoolean("AutoSync", True)
        pAutoExport = DB.GetConfigBoolean("AutoExport", True)
        pDocumentsFolderPath = DB.GetConfig("DocumentsFolderPath", DefaultDocumentsFolderPath)
        pAutoArchive = DB.GetConfigBoolean("AutoArchive", True)
        ' Stored as plain digits, so a stored value that is not an integer makes CInt throw out of
        ' the constructor.
        pAutoArchiveMonths = CInt(DB.GetConfig("AutoArchiveMonths", "24"))
        ' A tick count is stored as text; the default "0" yields Date.MinValue, the same value as
        ' a Nothing Date.
        pAutoArchiveLastCheck = New Date(CLng(DB.GetConfig("AutoArchiveLastCheck", "0")))
        pAutoBackup = DB.GetConfigBoolean("AutoBackup", True)
        pAutoBackupLastDate = New Date(CLng(DB.GetConfig("AutoBackupLastDate", "0")))
        pAutoRefreshTermInfo = DB.GetConfigBoolean("AutoRefreshTermInfo", False)
        pShowDownloadExceptions = DB.GetConfigBoolean("ShowDownloadExceptions", True)
        pAllowOrphanTimbs = DB.GetConfigBoolean("AllowOrphanTimbs", True)
        pRFIDReceiveTermAddress = DB.GetConfig("RFIDReceiveTermAddress", "")
        pShowWorkcodeTimbs = DB.GetConfigBoolean("ShowWorkcodeTimbs", False)
        pShiftIdentify = DB.GetConfigBoolean("ShiftIdentify", False)
        ' Parsed as a Decimal with a dot separator and then narrowed to Single, so "7.5" is read
        ' as 7.5 hours.
        pShiftMaxWork = CSng(Decimal.Parse(DB.GetConfig("ShiftMaxWorkHours", "12"), enUSCulture))
        pShowAdvancedControls = DB.GetConfigBoolean("ShowAdvancedControls", False)
        ' The stored text must match the hh:mm pattern; for example "06:00" gives a TimeSpan of 6
        ' hours.
        pVirtualMidnightTime = TimeSpan.ParseExact(DB.GetConfig("VirtualMidnightTime", "00:00"), "hh\:mm", enUSCulture)
        pCheckAndSetInstallationID = DB.GetConfigBoolean("CheckAndSetInstallationID", True)
        ' A missing default folder is recreated silently, while a missing custom folder is
        ' replaced by the default with a warning.
        If Not IO.Directory.Exists(pDocumentsFolderPath) Then
            If pDocumentsFolderPath = DefaultDocumentsFolderPath Then
                IO.Directory.CreateDirectory(pDocumentsFolderPath)
            Else
                Dim Msg As String = "La cartella di backup e archiviazione configurata (""" & pDocumentsFolderPath & """) è inesistente. Sarà ripristinata la configurazione di default (""" & DefaultDocumentsFolderPath & """)."
                ' When StartParams.AutoClose is set, the message box is skipped, but the warning
                ' is still logged.
                If Not StartParams.AutoClose Then MessageBox.Show(Msg, "Cartella inesistente, ripristinata cartella di default", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                AddLog(EventType.Warning, Msg)
                ' Assigning through the property creates the folder and stores the default path,
                ' so the next start does not warn again.
                DocumentsFolderPath = DefaultDocumentsFolderPath
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each setting pairs a backing field with a property whose setter writes through immediately;
    ''' there is no change check, so assigning the same value still writes it.
    ''' </summary>
    Dim pRFIDReceiveTermAddress As String
    Public Property RFIDReceiveTermAddress As String
        Get
            Return pRFIDReceiveTermAddress
        End Get
        Set(value As String)
            pRFIDReceiveTermAddress = value
            DB.SetConfig("RFIDReceiveTermAddress", value)
        End Set
    End Property

    Dim pAllowOrphanTimbs As Boolean
    Public Property AllowOrphanTimbs As Boolean
        Get
            Return pAllowOrphanTimbs
        End Get
        Set(value As Boolean)
            pAllowOrphanTimbs = value
            DB.SetConfig("AllowOrphanTimbs", value)
        End Set
    End Property

    Dim pIgnoreUpdateVersion As String
    Public Property IgnoreUpdateVersion As String
        Get
            Return pIgnoreUpdateVersion
        End Get
        Set(value As String)
            pIgnoreUpdateVersion = value
            DB.SetConfig("IgnoreUpdateVersion", value)
        End Set
    End Property

    Dim pCheckUpdatesAtStartup As Boolean
    Public Property CheckUpdatesAtStartup As Boolean
        Get
            Return pCheckUpdatesAtStartup
        End Get
        Set(value As Boolean)
            pCheckUpdatesAtStartup = value
            DB.SetConfig("CheckUpdatesAtStartup", value)
        End Set
    End Property

    Dim pEnableDHCP As Boolean
    Public Property EnableDHCP As Boolean
        Get
            Return pEnableDHCP
        End Get
        Set(value As Boolean)
            pEnableDHCP = value
            DB.SetConfig("EnableDHCP", value)
        End Set
    End Property

    Dim pAutoDetectAtStart As Boolean
    Public Property AutoDetectAtStart As Boolean
        Get
            Return pAutoDetectAtStart
        End Get
        Set(value As Boolean)
            pAutoDetectAtStart = value
            DB.SetConfig("AutoDetectAtStart", value)
        End Set
    End Property

    Dim pAutoDetectPenDrive As Boolean
    Public Property AutoDetectPenDrive As Boolean
        Get
            Return pAutoDetectPenDrive
        End Get
        Set(value As Boolean)
            pAutoDetectPenDrive = value
            DB.SetConfig("AutoDetectPenDrive", value)
        End Set
    End Property

    Dim pAutoSync As Boolean
    Public Property AutoSync As Boolean
        Get
            Return pAutoSync
        End Get
        Set(value As Boolean)
            pAutoSync = value
            DB.SetConfig("AutoSync", value)
        End Set
    End Property

    Dim pAutoExport As Boolean
    Public Property AutoExport As Boolean
        Get
            Return pAutoExport
        End Get
        Set(value As Boolean)
            pAutoExport = value
            DB.SetConfig("AutoExport", value)
        End Set
    End Property

    Dim pDocumentsFolderPath As String
    Public Property DocumentsFolderPath As String
        Get
            Return pDocumentsFolderPath
        End Get
        Set(value As String)
            ' The folder is created before the field and the stored value change, so if creation
            ' throws, both keep the old path; an existing folder is left as it is.
            IO.Directory.CreateDirectory(value)
            pDocumentsFolderPath = value
            DB.SetConfig("DocumentsFolderPath", value)
        End Set
    End Property

    Dim pAutoArchive As Boolean
    Public Property AutoArchive As Boolean
        Get
            Return pAutoArchive
        End Get
        Set(value As Boolean)
            pAutoArchive = value
            DB.SetConfig("AutoArchive", value)
        End Set
    End Property

    Dim pAutoArchiveMonths As Integer
    Public Property AutoArchiveMonths As Integer
        Get
            Return pAutoArchiveMonths
        End Get
        Set(value As Integer)
            pAutoArchiveMonths = value
            DB.SetConfig("AutoArchiveMonths", CStr(value))
            ' Changing the month count resets the last check to Nothing, which the setter stores
            ' as 0 ticks, the same as the constructor's default.
            AutoArchiveLastCheck = Nothing
        End Set
    End Property

    Dim pAutoArchiveLastCheck As Date
    Public Property AutoArchiveLastCheck As Date
        Get
            Return pAutoArchiveLastCheck
        End Get
        Set(value As Date)
            pAutoArchiveLastCheck = value
            ' Ticks round-trip the full date and time of day exactly, but the DateTimeKind is not
            ' stored.
            DB.SetConfig("AutoArchiveLastCheck", CStr(value.Ticks))
        End Set
    End Property

    Dim pAutoBackup As Boolean
    Public Property AutoBackup As Boolean
        Get
            Return pAutoBackup
        End Get
        Set(value As Boolean)
            pAutoBackup = value
            DB.SetConfig("AutoBackup", value)
        End Set
    End Property

    Dim pAutoBackupLastDate As Date
    Public Property AutoBackupLastDate As Date
        Get
            Return pAutoBackupLastDate
        End Get
        Set(value As Date)
            pAutoBackupLastDate = value
            ' Same tick-count storage as AutoArchiveLastCheck, read back in the constructor with
            ' CLng and New Date.
            DB.SetConfig("AutoBackupLastDate", CStr(value.Ticks))
        End Set
    End Property

    Dim pAutoRefreshTermInfo As Boolean
    Public Property AutoRefreshTermInfo As Boolean
        Get
            Return pAutoRefreshTermInfo
        End Get
        Set(value As Boolean)
            pAutoRefreshTermInfo = value
            DB.SetConfig("AutoRefreshTermInfo", value)
        End Set
    End Property

    Dim pShowDownloadExceptions As Boolean
    Public Property ShowDownloadExceptions As Boolean
        Get
            Return pShowDownloadExceptions
        End Get
        Set(value As Boolean)
            pShowDownloadExceptions = value
            DB.SetConfig("ShowDownloadExceptions", value)
        End Set
    End Property

    Dim pShowWorkcodeTimbs As Boolean
    Public Property ShowWorkcodeTimbs As Boolean
        Get
            Return pShowWorkcodeTimbs
        End Get
        Set(value As Boolean)
            pShowWorkcodeTimbs = value
            DB.SetConfig("ShowWorkcodeTimbs", value)
        End Set
    End Property

    Dim pShiftIdentify As Boolean
    Public Property ShiftIdentify As Boolean
        Get
            Return pShiftIdentify
        End Get
        Set(value As Boolean)
            pShiftIdentify = value
            DB.SetConfig("ShiftIdentify", value)
        End Set
    End Property

    Dim pShiftMaxWork As Single
    ''' <summary>
    ''' Exposed as Decimal but cached as Single, while the stored text is formatted from the Decimal
    ''' passed in, so 9.5 is written as "9.5".
    ''' </summary>
    Public Property ShiftMaxWorkHours As Decimal
        Get
            Return CDec(pShiftMaxWork)
        End Get
        Set(value As Decimal)
            pShiftMaxWork = CSng(value)
            DB.SetConfig("ShiftMaxWorkHours", value.ToString(enUSCulture))
        End Set
    End Property

    Dim pShowAdvancedControls As Boolean
    Public Property ShowAdvancedControls As Boolean
        Get
            Return pShowAdvancedControls
        End Get
        Set(value As Boolean)
            pShowAdvancedControls = value
            DB.SetConfig("ShowAdvancedControls", value)
        End Set
    End Property

    Dim pVirtualMidnightTime As TimeSpan
    Public Property VirtualMidnightTime As TimeSpan
        Get
            Return pVirtualMidnightTime
        End Get
        Set(value As TimeSpan)
            ' Seconds and days are dropped from both the cached and the stored value: 1.02:30:45
            ' is cached as 02:30 and written as "02:30".
            pVirtualMidnightTime = New TimeSpan(value.Hours, value.Minutes, 0)
            DB.SetConfig("VirtualMidnightTime", value.ToString("hh\:mm", enUSCulture))
        End Set
    End Property

    Dim pCheckAndSetInstallationID As Boolean
    Public Property CheckAndSetInstallationID As Boolean
        Get
            Return pCheckAndSetInstallationID
        End Get
        Set(value As Boolean)
            pCheckAndSetInstallationID = value
            ' Like the other Boolean settings, the value is read back at construction through
            ' DB.GetConfigBoolean with True as the default.
            DB.SetConfig("CheckAndSetInstallationID", value)
        End Set
    End Property

End Class
