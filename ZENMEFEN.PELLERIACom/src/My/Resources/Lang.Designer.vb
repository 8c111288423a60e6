Option Strict On
Option Explicit On

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class for the program's UI strings (Lang.resx).
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Class Lang
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        Friend Sub New()
            MyBase.New
        End Sub
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ZENMEFEN.PELLERIACom.Lang", GetType(Lang).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property AccessDenied() As String
            Get
                Return ResourceManager.GetString("AccessDenied", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AddDeviceDialog_Text() As String
            Get
                Return ResourceManager.GetString("AddDeviceDialog_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AddDeviceDialog_Title() As String
            Get
                Return ResourceManager.GetString("AddDeviceDialog_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Administrator() As String
            Get
                Return ResourceManager.GetString("Administrator", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AdobeReaderInstallRequest_Text() As String
            Get
                Return ResourceManager.GetString("AdobeReaderInstallRequest_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AdobeReaderInstallRequest_Title() As String
            Get
                Return ResourceManager.GetString("AdobeReaderInstallRequest_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AlarmPlayConfirm_Text() As String
            Get
                Return ResourceManager.GetString("AlarmPlayConfirm_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AlarmPlayConfirm_Title() As String
            Get
                Return ResourceManager.GetString("AlarmPlayConfirm_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AllMasculine() As String
            Get
                Return ResourceManager.GetString("AllMasculine", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ApplyingInProgress() As String
            Get
                Return ResourceManager.GetString("ApplyingInProgress", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ArchiveDeleteConfirm_Text_Plural() As String
            Get
                Return ResourceManager.GetString("ArchiveDeleteConfirm_Text_Plural", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ArchiveDeleteConfirm_Text_Singular() As String
            Get
                Return ResourceManager.GetString("ArchiveDeleteConfirm_Text_Singular", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ArchiveDeleteConfirm_Title() As String
            Get
                Return ResourceManager.GetString("ArchiveDeleteConfirm_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ArchiveDeleteError() As String
            Get
                Return ResourceManager.GetString("ArchiveDeleteError", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ArchiveDeleteSecondConfirm_Text() As String
            Get
                Return ResourceManager.GetString("ArchiveDeleteSecondConfirm_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ArchiveDeleteSecondConfirm_Title() As String
            Get
                Return ResourceManager.GetString("ArchiveDeleteSecondConfirm_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ArgumentNotAllowedInPWZCOM() As String
            Get
                Return ResourceManager.GetString("ArgumentNotAllowedInPWZCOM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Arrot15minutes() As String
            Get
                Return ResourceManager.GetString("Arrot15minutes", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Arrot1hour() As String
            Get
                Return ResourceManager.GetString("Arrot1hour", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Arrot30minutes() As String
            Get
                Return ResourceManager.GetString("Arrot30minutes", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Arrot5minutes() As String
            Get
                Return ResourceManager.GetString("Arrot5minutes", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AtRowFormat() As String
            Get
                Return ResourceManager.GetString("AtRowFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AutomaticShiftIdentificationDeactivated_Text() As String
            Get
                Return ResourceManager.GetString("AutomaticShiftIdentificationDeactivated_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AutomaticShiftIdentificationDeactivated_Title() As String
            Get
                Return ResourceManager.GetString("AutomaticShiftIdentificationDeactivated_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CancelledOperation() As String
            Get
                Return ResourceManager.GetString("CancelledOperation", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CancelledOperationByUser() As String
            Get
                Return ResourceManager.GetString("CancelledOperationByUser", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CartellinoShort() As String
            Get
                Return ResourceManager.GetString("CartellinoShort", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CheckingUserFormat() As String
            Get
                Return ResourceManager.GetString("CheckingUserFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CommandAlreadyInQueue_Text() As String
            Get
                Return ResourceManager.GetString("CommandAlreadyInQueue_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CommandAlreadyInQueue_Title() As String
            Get
                Return ResourceManager.GetString("CommandAlreadyInQueue_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CommandLineHelp_Title() As String
            Get
                Return ResourceManager.GetString("CommandLineHelp_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CommunicationWithDevice() As String
            Get
                Return ResourceManager.GetString("CommunicationWithDevice", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ComparingUsers() As String
            Get
                Return ResourceManager.GetString("ComparingUsers", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CompletedOperation() As String
            Get
                Return ResourceManager.GetString("CompletedOperation", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Connecting() As String
            Get
                Return ResourceManager.GetString("Connecting", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConnectingToDevice() As String
            Get
                Return ResourceManager.GetString("ConnectingToDevice", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConnectingToFormat() As String
            Get
                Return ResourceManager.GetString("ConnectingToFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConnectionError() As String
            Get
                Return ResourceManager.GetString("ConnectionError", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CouldNotConnectAfterDHCP() As String
            Get
                Return ResourceManager.GetString("CouldNotConnectAfterDHCP", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CouldNotConnectToTerm() As String
            Get
                Return ResourceManager.GetString("CouldNotConnectToTerm", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CouldNotDetectNewIP() As String
            Get
                Return ResourceManager.GetString("CouldNotDetectNewIP", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CustomProblemPleaseReinstall() As String
            Get
                Return ResourceManager.GetString("CustomProblemPleaseReinstall", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DBCompactConfirm_Text() As String
            Get
                Return ResourceManager.GetString("DBCompactConfirm_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DBCompactConfirm_Title() As String
            Get
                Return ResourceManager.GetString("DBCompactConfirm_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DBUpgradeDialog_Title() As String
            Get
                Return ResourceManager.GetString("DBUpgradeDialog_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DBUpgradeRequest_Text() As String
            Get
                Return ResourceManager.GetString("DBUpgradeRequest_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DBUpgradeRequest_Title() As String
            Get
                Return ResourceManager.GetString("DBUpgradeRequest_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DebugDisable() As String
            Get
                Return ResourceManager.GetString("DebugDisable", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DebugEnable() As String
            Get
                Return ResourceManager.GetString("DebugEnable", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DeleteFingerprints() As String
            Get
                Return ResourceManager.GetString("DeleteFingerprints", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DeleteInstallationID_Text() As String
            Get
                Return ResourceManager.GetString("DeleteInstallationID_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DeleteInstallationID_Title() As String
            Get
                Return ResourceManager.GetString("DeleteInstallationID_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DeletingFingerprintsFile() As String
            Get
                Return ResourceManager.GetString("DeletingFingerprintsFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DeletingUserFingerprintsFormat() As String
            Get
                Return ResourceManager.GetString("DeletingUserFingerprintsFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DeletingUsers() As String
            Get
                Return ResourceManager.GetString("DeletingUsers", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DetectingNewIP() As String
            Get
                Return ResourceManager.GetString("DetectingNewIP", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DeviceDoesntSupportFingerprints() As String
            Get
                Return ResourceManager.GetString("DeviceDoesntSupportFingerprints", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DeviceInfoFormat() As String
            Get
                Return ResourceManager.GetString("DeviceInfoFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DeviceNotReachable() As String
            Get
                Return ResourceManager.GetString("DeviceNotReachable", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DeviceNotReachableLocalIPFormat() As String
            Get
                Return ResourceManager.GetString("DeviceNotReachableLocalIPFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DevicesSynching() As String
            Get
                Return ResourceManager.GetString("DevicesSynching", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DeviceUsedOnDifferentInstallation() As String
            Get
                Return ResourceManager.GetString("DeviceUsedOnDifferentInstallation", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DeviceUsersChecking() As String
            Get
                Return ResourceManager.GetString("DeviceUsersChecking", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DeviceWithCodeNotFoundFormat() As String
            Get
                Return ResourceManager.GetString("DeviceWithCodeNotFoundFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DeviceWithCodeNotFoundMessage_TextFormat() As String
            Get
                Return ResourceManager.GetString("DeviceWithCodeNotFoundMessage_TextFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DeviceWithCodeNotFoundMessage_Title() As String
            Get
                Return ResourceManager.GetString("DeviceWithCodeNotFoundMessage_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DifferentInstallationID_AddTerm_Text() As String
            Get
                Return ResourceManager.GetString("DifferentInstallationID_AddTerm_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DifferentInstallationID_AddTerm_Title() As String
            Get
                Return ResourceManager.GetString("DifferentInstallationID_AddTerm_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DifferentInstallationID_Timbs_Text() As String
            Get
                Return ResourceManager.GetString("DifferentInstallationID_Timbs_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DifferentInstallationID_Timbs_Title() As String
            Get
                Return ResourceManager.GetString("DifferentInstallationID_Timbs_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DifferentInstallationID_Users_Text() As String
            Get
                Return ResourceManager.GetString("DifferentInstallationID_Users_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DifferentInstallationID_Users_Title() As String
            Get
                Return ResourceManager.GetString("DifferentInstallationID_Users_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DifferentUserUpdatedFromDeviceFormat() As String
            Get
                Return ResourceManager.GetString("DifferentUserUpdatedFromDeviceFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DiscardingPunches() As String
            Get
                Return ResourceManager.GetString("DiscardingPunches", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DiscoverEndedWaitingForUser() As String
            Get
                Return ResourceManager.GetString("DiscoverEndedWaitingForUser", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DiscoverInProgress() As String
            Get
                Return ResourceManager.GetString("DiscoverInProgress", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DummyErrorText() As String
            Get
                Return ResourceManager.GetString("DummyErrorText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DupePunchesFoundMessage_TextFormat() As String
            Get
                Return ResourceManager.GetString("DupePunchesFoundMessage_TextFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DupePunchesFoundMessage_Title() As String
            Get
                Return ResourceManager.GetString("DupePunchesFoundMessage_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DuringFileOpening() As String
            Get
                Return ResourceManager.GetString("DuringFileOpening", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorActivatingDeactivatingUsers() As String
            Get
                Return ResourceManager.GetString("ErrorActivatingDeactivatingUsers", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorActivatingDeactivatingWorkcodes() As String
            Get
                Return ResourceManager.GetString("ErrorActivatingDeactivatingWorkcodes", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorAddingDevices() As String
            Get
                Return ResourceManager.GetString("ErrorAddingDevices", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorAddingFoundDevices() As String
            Get
                Return ResourceManager.GetString("ErrorAddingFoundDevices", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorAddingWorkcode() As String
            Get
                Return ResourceManager.GetString("ErrorAddingWorkcode", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorAssociatingPunches() As String
            Get
                Return ResourceManager.GetString("ErrorAssociatingPunches", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorAssocOrphanTimbs() As String
            Get
                Return ResourceManager.GetString("ErrorAssocOrphanTimbs", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorChangingDeviceName() As String
            Get
                Return ResourceManager.GetString("ErrorChangingDeviceName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorCheckingExistingWorkcodeFormat() As String
            Get
                Return ResourceManager.GetString("ErrorCheckingExistingWorkcodeFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorCheckingInstallationID() As String
            Get
                Return ResourceManager.GetString("ErrorCheckingInstallationID", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorCheckingUpdates() As String
            Get
                Return ResourceManager.GetString("ErrorCheckingUpdates", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorCommunicatingWihDevice() As String
            Get
                Return ResourceManager.GetString("ErrorCommunicatingWihDevice", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorConnectingToDevice() As String
            Get
                Return ResourceManager.GetString("ErrorConnectingToDevice", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorCreatingUser() As String
            Get
                Return ResourceManager.GetString("ErrorCreatingUser", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorDeletingUserFormat() As String
            Get
                Return ResourceManager.GetString("ErrorDeletingUserFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorDeletingUserFromDevice_TextFormat() As String
            Get
                Return ResourceManager.GetString("ErrorDeletingUserFromDevice_TextFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorDeletingUserFromDevice_Title() As String
            Get
                Return ResourceManager.GetString("ErrorDeletingUserFromDevice_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorDeletingWorkcode() As String
            Get
                Return ResourceManager.GetString("ErrorDeletingWorkcode", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorDeselectingAllPunches() As String
            Get
                Return ResourceManager.GetString("ErrorDeselectingAllPunches", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorDetails() As String
            Get
                Return ResourceManager.GetString("ErrorDetails", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorDetectingNewIP() As String
            Get
                Return ResourceManager.GetString("ErrorDetectingNewIP", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorDownloadingPunchesFromFormat() As String
            Get
                Return ResourceManager.GetString("ErrorDownloadingPunchesFromFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorExecuting() As String
            Get
                Return ResourceManager.GetString("ErrorExecuting", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorExportingPunches() As String
            Get
                Return ResourceManager.GetString("ErrorExportingPunches", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorGeneratingInstallationID() As String
            Get
                Return ResourceManager.GetString("ErrorGeneratingInstallationID", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorGeneratingNewWorkcodeCodeFormat() As String
            Get
                Return ResourceManager.GetString("ErrorGeneratingNewWorkcodeCodeFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorGeneratingTimeCards() As String
            Get
                Return ResourceManager.GetString("ErrorGeneratingTimeCards", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorImportingPunchesFormat() As String
            Get
                Return ResourceManager.GetString("ErrorImportingPunchesFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorImportingUsers() As String
            Get
                Return ResourceManager.GetString("ErrorImportingUsers", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorImportingUsersFormat() As String
            Get
                Return ResourceManager.GetString("ErrorImportingUsersFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorLoading() As String
            Get
                Return ResourceManager.GetString("ErrorLoading", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorLoadingCombos() As String
            Get
                Return ResourceManager.GetString("ErrorLoadingCombos", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorLoadingConfiguration() As String
            Get
                Return ResourceManager.GetString("ErrorLoadingConfiguration", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorLoadingDownloadBatchesList() As String
            Get
                Return ResourceManager.GetString("ErrorLoadingDownloadBatchesList", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorLoadingInfo() As String
            Get
                Return ResourceManager.GetString("ErrorLoadingInfo", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorLoadingPunchesFromDiskFormat() As String
            Get
                Return ResourceManager.GetString("ErrorLoadingPunchesFromDiskFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorLoadingTimbsEditSelection() As String
            Get
                Return ResourceManager.GetString("ErrorLoadingTimbsEditSelection", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorLoadingUsers() As String
            Get
                Return ResourceManager.GetString("ErrorLoadingUsers", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorLoadingWorkcodesFromDB() As String
            Get
                Return ResourceManager.GetString("ErrorLoadingWorkcodesFromDB", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorMovingDB() As String
            Get
                Return ResourceManager.GetString("ErrorMovingDB", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorOpeningDatabaseAndLogFolder() As String
            Get
                Return ResourceManager.GetString("ErrorOpeningDatabaseAndLogFolder", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorOpeningHelpdeskWebsite() As String
            Get
                Return ResourceManager.GetString("ErrorOpeningHelpdeskWebsite", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorOpeningHistoricArchivesAndBackupsFolder() As String
            Get
                Return ResourceManager.GetString("ErrorOpeningHistoricArchivesAndBackupsFolder", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorOpeningWebPage() As String
            Get
                Return ResourceManager.GetString("ErrorOpeningWebPage", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorPlayingSound() As String
            Get
                Return ResourceManager.GetString("ErrorPlayingSound", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorPostSplashScreenLoading() As String
            Get
                Return ResourceManager.GetString("ErrorPostSplashScreenLoading", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorQueuingSendAllUsersCommand() As String
            Get
                Return ResourceManager.GetString("ErrorQueuingSendAllUsersCommand", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorReceivingPunches() As String
            Get
                Return ResourceManager.GetString("ErrorReceivingPunches", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorReceivingWorkcodesFromDevice() As String
            Get
                Return ResourceManager.GetString("ErrorReceivingWorkcodesFromDevice", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorRecoveringPunches() As String
            Get
                Return ResourceManager.GetString("ErrorRecoveringPunches", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorRefreshingDevicesList() As String
            Get
                Return ResourceManager.GetString("ErrorRefreshingDevicesList", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorRemovingDeviceFormat() As String
            Get
                Return ResourceManager.GetString("ErrorRemovingDeviceFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorRenamingDeviceFormat() As String
            Get
                Return ResourceManager.GetString("ErrorRenamingDeviceFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorRenamingPendriveFileFormat() As String
            Get
                Return ResourceManager.GetString("ErrorRenamingPendriveFileFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorReportElab() As String
            Get
                Return ResourceManager.GetString("ErrorReportElab", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorReportElabEnd() As String
            Get
                Return ResourceManager.GetString("ErrorReportElabEnd", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorRequestedOperation() As String
            Get
                Return ResourceManager.GetString("ErrorRequestedOperation", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorRestoringPunches() As String
            Get
                Return ResourceManager.GetString("ErrorRestoringPunches", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorSavingPunchesError_Title() As String
            Get
                Return ResourceManager.GetString("ErrorSavingPunchesError_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorSelectingAllPunches() As String
            Get
                Return ResourceManager.GetString("ErrorSelectingAllPunches", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorSendingUsers() As String
            Get
                Return ResourceManager.GetString("ErrorSendingUsers", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorSendingWorkcodes() As String
            Get
                Return ResourceManager.GetString("ErrorSendingWorkcodes", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorSettingDebugState() As String
            Get
                Return ResourceManager.GetString("ErrorSettingDebugState", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorSettingIPAddress() As String
            Get
                Return ResourceManager.GetString("ErrorSettingIPAddress", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorSettingPunchesStatus() As String
            Get
                Return ResourceManager.GetString("ErrorSettingPunchesStatus", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorSettingUsersGroup() As String
            Get
                Return ResourceManager.GetString("ErrorSettingUsersGroup", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorStoringFingerprintsFromUSBReader() As String
            Get
                Return ResourceManager.GetString("ErrorStoringFingerprintsFromUSBReader", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorSynchingDevices() As String
            Get
                Return ResourceManager.GetString("ErrorSynchingDevices", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorUpdatingWorkcode() As String
            Get
                Return ResourceManager.GetString("ErrorUpdatingWorkcode", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorUpdatingWorkcodesToFormat() As String
            Get
                Return ResourceManager.GetString("ErrorUpdatingWorkcodesToFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorUsersSendElabExFormat() As String
            Get
                Return ResourceManager.GetString("ErrorUsersSendElabExFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorUsersSendFormat() As String
            Get
                Return ResourceManager.GetString("ErrorUsersSendFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorWritingFileFormat() As String
            Get
                Return ResourceManager.GetString("ErrorWritingFileFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorWritingUsersRegistryToDiskFormat() As String
            Get
                Return ResourceManager.GetString("ErrorWritingUsersRegistryToDiskFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ExportingPunches() As String
            Get
                Return ResourceManager.GetString("ExportingPunches", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ExportingUsersRegistry() As String
            Get
                Return ResourceManager.GetString("ExportingUsersRegistry", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ExportUsersList() As String
            Get
                Return ResourceManager.GetString("ExportUsersList", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ExportWorkcodes() As String
            Get
                Return ResourceManager.GetString("ExportWorkcodes", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Firmware() As String
            Get
                Return ResourceManager.GetString("Firmware", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FirstShiftIdentificationConfirm_Text() As String
            Get
                Return ResourceManager.GetString("FirstShiftIdentificationConfirm_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FirstShiftIdentificationConfirm_Title() As String
            Get
                Return ResourceManager.GetString("FirstShiftIdentificationConfirm_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FormLoadingErrorFormat() As String
            Get
                Return ResourceManager.GetString("FormLoadingErrorFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FoundFingerprintsInDeviceFormat() As String
            Get
                Return ResourceManager.GetString("FoundFingerprintsInDeviceFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FoundOrphanTimbsFormat() As String
            Get
                Return ResourceManager.GetString("FoundOrphanTimbsFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property HelpFileNotFound_TextFormat() As String
            Get
                Return ResourceManager.GetString("HelpFileNotFound_TextFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property HelpFileNotFound_Title() As String
            Get
                Return ResourceManager.GetString("HelpFileNotFound_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property HelpFileOpenErrorFormat() As String
            Get
                Return ResourceManager.GetString("HelpFileOpenErrorFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImportedNewPunchesFormat() As String
            Get
                Return ResourceManager.GetString("ImportedNewPunchesFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImportedNewPunchFormat() As String
            Get
                Return ResourceManager.GetString("ImportedNewPunchFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImportingUsersFormat() As String
            Get
                Return ResourceManager.GetString("ImportingUsersFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property InexistantDBMoveConfirm_TextFormat() As String
            Get
                Return ResourceManager.GetString("InexistantDBMoveConfirm_TextFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property InexistantDBMoveConfirm_Title() As String
            Get
                Return ResourceManager.GetString("InexistantDBMoveConfirm_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property InexistantUsersGroupCode() As String
            Get
                Return ResourceManager.GetString("InexistantUsersGroupCode", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property InfoOn() As String
            Get
                Return ResourceManager.GetString("InfoOn", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property InvalidFormat() As String
            Get
                Return ResourceManager.GetString("InvalidFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LastContact() As String
            Get
                Return ResourceManager.GetString("LastContact", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Loading() As String
            Get
                Return ResourceManager.GetString("Loading", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LoadingList() As String
            Get
                Return ResourceManager.GetString("LoadingList", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LoadingPunchesFromFormat() As String
            Get
                Return ResourceManager.GetString("LoadingPunchesFromFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MACAddressFailedDetection() As String
            Get
                Return ResourceManager.GetString("MACAddressFailedDetection", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MACAddressNeverDetected() As String
            Get
                Return ResourceManager.GetString("MACAddressNeverDetected", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MACAddressNulledResultMessage() As String
            Get
                Return ResourceManager.GetString("MACAddressNulledResultMessage", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MacAddressRetrieval() As String
            Get
                Return ResourceManager.GetString("MacAddressRetrieval", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MalformedLineDateTimeNotCorrect() As String
            Get
                Return ResourceManager.GetString("MalformedLineDateTimeNotCorrect", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MalformedLineDateTimeNotFound() As String
            Get
                Return ResourceManager.GetString("MalformedLineDateTimeNotFound", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MalformedLineDeviceNameNotFound() As String
            Get
                Return ResourceManager.GetString("MalformedLineDeviceNameNotFound", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MalformedLineDontStartWith() As String
            Get
                Return ResourceManager.GetString("MalformedLineDontStartWith", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MalformedLineEndApix() As String
            Get
                Return ResourceManager.GetString("MalformedLineEndApix", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ManualDownload() As String
            Get
                Return ResourceManager.GetString("ManualDownload", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Never() As String
            Get
                Return ResourceManager.GetString("Never", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NewDevicesFound_Description() As String
            Get
                Return ResourceManager.GetString("NewDevicesFound_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NewDevicesFound_Title() As String
            Get
                Return ResourceManager.GetString("NewDevicesFound_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NewIPDetected() As String
            Get
                Return ResourceManager.GetString("NewIPDetected", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NewUserImportedFromDeviceFormat() As String
            Get
                Return ResourceManager.GetString("NewUserImportedFromDeviceFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NewUsersDevices_MessageFormat() As String
            Get
                Return ResourceManager.GetString("NewUsersDevices_MessageFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NewUsersDevices_Title() As String
            Get
                Return ResourceManager.GetString("NewUsersDevices_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property No() As String
            Get
                Return ResourceManager.GetString("No", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NoDeleteHasBeenDone() As String
            Get
                Return ResourceManager.GetString("NoDeleteHasBeenDone", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NoneMasculine() As String
            Get
                Return ResourceManager.GetString("NoneMasculine", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NoPunches() As String
            Get
                Return ResourceManager.GetString("NoPunches", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NoSecurityTimbFile() As String
            Get
                Return ResourceManager.GetString("NoSecurityTimbFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NotImportedUsers_MessageFormat() As String
            Get
                Return ResourceManager.GetString("NotImportedUsers_MessageFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NotImportedUsers_Title() As String
            Get
                Return ResourceManager.GetString("NotImportedUsers_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NotNumericDeviceIDError() As String
            Get
                Return ResourceManager.GetString("NotNumericDeviceIDError", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NoUSBDiskMessage_Text() As String
            Get
                Return ResourceManager.GetString("NoUSBDiskMessage_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NoUSBDiskMessage_Title() As String
            Get
                Return ResourceManager.GetString("NoUSBDiskMessage_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property OfWichInactiveFormat() As String
            Get
                Return ResourceManager.GetString("OfWichInactiveFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property OpeningExportFile() As String
            Get
                Return ResourceManager.GetString("OpeningExportFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property OpeningFileFormat() As String
            Get
                Return ResourceManager.GetString("OpeningFileFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property OpenTimbFile_ErrFilename() As String
            Get
                Return ResourceManager.GetString("OpenTimbFile_ErrFilename", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property OpenTimbFile_Filter() As String
            Get
                Return ResourceManager.GetString("OpenTimbFile_Filter", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property OpenTimbFile_Title() As String
            Get
                Return ResourceManager.GetString("OpenTimbFile_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property OperationFailed() As String
            Get
                Return ResourceManager.GetString("OperationFailed", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PasswordNotSet() As String
            Get
                Return ResourceManager.GetString("PasswordNotSet", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PasswordStatusUnknown() As String
            Get
                Return ResourceManager.GetString("PasswordStatusUnknown", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PendriveBatchNameFormat() As String
            Get
                Return ResourceManager.GetString("PendriveBatchNameFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PendriveStoreUsersEnd_Text() As String
            Get
                Return ResourceManager.GetString("PendriveStoreUsersEnd_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PendriveStoreUsersEnd_Title() As String
            Get
                Return ResourceManager.GetString("PendriveStoreUsersEnd_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PendriveStoreUsersError() As String
            Get
                Return ResourceManager.GetString("PendriveStoreUsersError", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PingingNewIP() As String
            Get
                Return ResourceManager.GetString("PingingNewIP", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PingNewIPAlreadyOccupied() As String
            Get
                Return ResourceManager.GetString("PingNewIPAlreadyOccupied", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Preparing() As String
            Get
                Return ResourceManager.GetString("Preparing", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PresentiShort() As String
            Get
                Return ResourceManager.GetString("PresentiShort", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PunchesExportConfirm_Text() As String
            Get
                Return ResourceManager.GetString("PunchesExportConfirm_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PunchesExportConfirm_Title() As String
            Get
                Return ResourceManager.GetString("PunchesExportConfirm_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PunchesExportDialog_Title() As String
            Get
                Return ResourceManager.GetString("PunchesExportDialog_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PunchesExportErrDescr0Format() As String
            Get
                Return ResourceManager.GetString("PunchesExportErrDescr0Format", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PunchesExportErrDescr1Format() As String
            Get
                Return ResourceManager.GetString("PunchesExportErrDescr1Format", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PunchesExportErrDescr2Format() As String
            Get
                Return ResourceManager.GetString("PunchesExportErrDescr2Format", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PunchesExportErrDescr3Format() As String
            Get
                Return ResourceManager.GetString("PunchesExportErrDescr3Format", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PunchesExportErrDescr4Format() As String
            Get
                Return ResourceManager.GetString("PunchesExportErrDescr4Format", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PunchesExportErrDescrUnknownFormat() As String
            Get
                Return ResourceManager.GetString("PunchesExportErrDescrUnknownFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PunchesExportProgressFormat() As String
            Get
                Return ResourceManager.GetString("PunchesExportProgressFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PunchesFileLoadedFormat() As String
            Get
                Return ResourceManager.GetString("PunchesFileLoadedFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PunchesFilesLoadedFormat() As String
            Get
                Return ResourceManager.GetString("PunchesFilesLoadedFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PunchesImportingEnd_Title() As String
            Get
                Return ResourceManager.GetString("PunchesImportingEnd_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PunchesInfoFormat() As String
            Get
                Return ResourceManager.GetString("PunchesInfoFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PunchesReceive() As String
            Get
                Return ResourceManager.GetString("PunchesReceive", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PunchesRecoveryInProgress() As String
            Get
                Return ResourceManager.GetString("PunchesRecoveryInProgress", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PunchesRecoveryText() As String
            Get
                Return ResourceManager.GetString("PunchesRecoveryText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PunchesRestoreRequest_Text() As String
            Get
                Return ResourceManager.GetString("PunchesRestoreRequest_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PunchesRestoreRequest_Title() As String
            Get
                Return ResourceManager.GetString("PunchesRestoreRequest_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PunchesSpreadsheet_TitleFormat() As String
            Get
                Return ResourceManager.GetString("PunchesSpreadsheet_TitleFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PunchOfFormat() As String
            Get
                Return ResourceManager.GetString("PunchOfFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PushDeviceRemoveConfirm_Text() As String
            Get
                Return ResourceManager.GetString("PushDeviceRemoveConfirm_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PushDeviceRemoveConfirm_Title() As String
            Get
                Return ResourceManager.GetString("PushDeviceRemoveConfirm_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RandomFeminineFirstWords() As String
            Get
                Return ResourceManager.GetString("RandomFeminineFirstWords", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RandomFeminineSecondWords() As String
            Get
                Return ResourceManager.GetString("RandomFeminineSecondWords", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RandomMasculineFirstWords() As String
            Get
                Return ResourceManager.GetString("RandomMasculineFirstWords", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RandomMasculineSecondWords() As String
            Get
                Return ResourceManager.GetString("RandomMasculineSecondWords", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReadingError() As String
            Get
                Return ResourceManager.GetString("ReadingError", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReadingErrorWithDetails() As String
            Get
                Return ResourceManager.GetString("ReadingErrorWithDetails", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReadingFingerprints() As String
            Get
                Return ResourceManager.GetString("ReadingFingerprints", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReadingInProgress() As String
            Get
                Return ResourceManager.GetString("ReadingInProgress", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReadingParameters() As String
            Get
                Return ResourceManager.GetString("ReadingParameters", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReadingToBeExportedPunches() As String
            Get
                Return ResourceManager.GetString("ReadingToBeExportedPunches", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReadingUsers() As String
            Get
                Return ResourceManager.GetString("ReadingUsers", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReadingUsersFromDB() As String
            Get
                Return ResourceManager.GetString("ReadingUsersFromDB", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Ready() As String
            Get
                Return ResourceManager.GetString("Ready", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReceivedPunchWithUnknownUserError() As String
            Get
                Return ResourceManager.GetString("ReceivedPunchWithUnknownUserError", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReceivedWrongAttendaceRecord() As String
            Get
                Return ResourceManager.GetString("ReceivedWrongAttendaceRecord", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReceivedWrongAttendanceRecords() As String
            Get
                Return ResourceManager.GetString("ReceivedWrongAttendanceRecords", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReceiveProgressFormat() As String
            Get
                Return ResourceManager.GetString("ReceiveProgressFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReceiveUsersConfirm_Text() As String
            Get
                Return ResourceManager.GetString("ReceiveUsersConfirm_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReceiveUsersConfirm_Title() As String
            Get
                Return ResourceManager.GetString("ReceiveUsersConfirm_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReceiveUsersDialog_Text() As String
            Get
                Return ResourceManager.GetString("ReceiveUsersDialog_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReceiveUsersDialog_Title() As String
            Get
                Return ResourceManager.GetString("ReceiveUsersDialog_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReceivingFingerprints() As String
            Get
                Return ResourceManager.GetString("ReceivingFingerprints", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReceivingFingerprintsFormat() As String
            Get
                Return ResourceManager.GetString("ReceivingFingerprintsFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReceivingPunches() As String
            Get
                Return ResourceManager.GetString("ReceivingPunches", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReceivingUsers() As String
            Get
                Return ResourceManager.GetString("ReceivingUsers", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReceivingUsers_Title() As String
            Get
                Return ResourceManager.GetString("ReceivingUsers_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReceivingUsersFormat() As String
            Get
                Return ResourceManager.GetString("ReceivingUsersFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReceivingUsersFromDeviceFormat() As String
            Get
                Return ResourceManager.GetString("ReceivingUsersFromDeviceFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RecoveryBatchTitle() As String
            Get
                Return ResourceManager.GetString("RecoveryBatchTitle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RemoteAssistanceCodeRequest_Text() As String
            Get
                Return ResourceManager.GetString("RemoteAssistanceCodeRequest_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RemoteAssistanceCodeRequest_Title() As String
            Get
                Return ResourceManager.GetString("RemoteAssistanceCodeRequest_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RemoteAssistanceRequest_Title() As String
            Get
                Return ResourceManager.GetString("RemoteAssistanceRequest_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RemoteAssistanceRequests_Text() As String
            Get
                Return ResourceManager.GetString("RemoteAssistanceRequests_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RemoteAssistanceWrongCode() As String
            Get
                Return ResourceManager.GetString("RemoteAssistanceWrongCode", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RemoveDeviceConfirm_TextFormat() As String
            Get
                Return ResourceManager.GetString("RemoveDeviceConfirm_TextFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RemoveDeviceConfirm_Title() As String
            Get
                Return ResourceManager.GetString("RemoveDeviceConfirm_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SavingPunches() As String
            Get
                Return ResourceManager.GetString("SavingPunches", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SelectDevices() As String
            Get
                Return ResourceManager.GetString("SelectDevices", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SelectDevicesToSendUsersTo() As String
            Get
                Return ResourceManager.GetString("SelectDevicesToSendUsersTo", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SendEmptyUsersConfirm_Text() As String
            Get
                Return ResourceManager.GetString("SendEmptyUsersConfirm_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SendEmptyUsersConfirm_Title() As String
            Get
                Return ResourceManager.GetString("SendEmptyUsersConfirm_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SendingUSerFingerprintsFormat() As String
            Get
                Return ResourceManager.GetString("SendingUSerFingerprintsFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SendingUserFormat() As String
            Get
                Return ResourceManager.GetString("SendingUserFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SendingUsers() As String
            Get
                Return ResourceManager.GetString("SendingUsers", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SendingWorkcodesToFormat() As String
            Get
                Return ResourceManager.GetString("SendingWorkcodesToFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SettingDaylightSaving() As String
            Get
                Return ResourceManager.GetString("SettingDaylightSaving", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SettingPunches() As String
            Get
                Return ResourceManager.GetString("SettingPunches", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SettingPunches_InitialStatus() As String
            Get
                Return ResourceManager.GetString("SettingPunches_InitialStatus", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SettingPunches_StatusFormat() As String
            Get
                Return ResourceManager.GetString("SettingPunches_StatusFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SpecialWorkcodeNotEditableMessage_Text() As String
            Get
                Return ResourceManager.GetString("SpecialWorkcodeNotEditableMessage_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SpecialWorkcodeNotEditableMessage_Title() As String
            Get
                Return ResourceManager.GetString("SpecialWorkcodeNotEditableMessage_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property StartPunchesDownload() As String
            Get
                Return ResourceManager.GetString("StartPunchesDownload", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Synching() As String
            Get
                Return ResourceManager.GetString("Synching", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TermDownloadError() As String
            Get
                Return ResourceManager.GetString("TermDownloadError", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TermHasTimbsWarning1_TextFormat() As String
            Get
                Return ResourceManager.GetString("TermHasTimbsWarning1_TextFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TermHasTimbsWarning1_Title() As String
            Get
                Return ResourceManager.GetString("TermHasTimbsWarning1_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TermHasTimbsWarning2_TextFormat() As String
            Get
                Return ResourceManager.GetString("TermHasTimbsWarning2_TextFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TermHasTimbsWarning2_Title() As String
            Get
                Return ResourceManager.GetString("TermHasTimbsWarning2_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TimbraturaShort() As String
            Get
                Return ResourceManager.GetString("TimbraturaShort", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TimbsImported() As String
            Get
                Return ResourceManager.GetString("TimbsImported", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TimeCardFilenameFormatAll() As String
            Get
                Return ResourceManager.GetString("TimeCardFilenameFormatAll", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TimeCardFilenameFormatByGroup() As String
            Get
                Return ResourceManager.GetString("TimeCardFilenameFormatByGroup", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TimeCardFilenameFormatByUser() As String
            Get
                Return ResourceManager.GetString("TimeCardFilenameFormatByUser", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TimeCardGeneratingDialog_Status() As String
            Get
                Return ResourceManager.GetString("TimeCardGeneratingDialog_Status", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TimeCardGeneratingDialog_StatusPreparing() As String
            Get
                Return ResourceManager.GetString("TimeCardGeneratingDialog_StatusPreparing", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TimeCardGeneratingDialog_Title() As String
            Get
                Return ResourceManager.GetString("TimeCardGeneratingDialog_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Unassigned() As String
            Get
                Return ResourceManager.GetString("Unassigned", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Unknown() As String
            Get
                Return ResourceManager.GetString("Unknown", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UnspecifiedError() As String
            Get
                Return ResourceManager.GetString("UnspecifiedError", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property USBKeyDownloadCriticalError() As String
            Get
                Return ResourceManager.GetString("USBKeyDownloadCriticalError", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property USBKeyInsertedMessage_Text() As String
            Get
                Return ResourceManager.GetString("USBKeyInsertedMessage_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property USBKeyInsertedMessage_Title() As String
            Get
                Return ResourceManager.GetString("USBKeyInsertedMessage_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property User() As String
            Get
                Return ResourceManager.GetString("User", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UserDeleteConfirm_Text() As String
            Get
                Return ResourceManager.GetString("UserDeleteConfirm_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UserDeleteConfirm_Title() As String
            Get
                Return ResourceManager.GetString("UserDeleteConfirm_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UserFingerprintsDeleteConfirm_Text() As String
            Get
                Return ResourceManager.GetString("UserFingerprintsDeleteConfirm_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UserIdenticalNotModifiedFormat() As String
            Get
                Return ResourceManager.GetString("UserIdenticalNotModifiedFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UserNotSentToDeviceFormat() As String
            Get
                Return ResourceManager.GetString("UserNotSentToDeviceFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Users() As String
            Get
                Return ResourceManager.GetString("Users", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UsersDeleteConfirm_Text() As String
            Get
                Return ResourceManager.GetString("UsersDeleteConfirm_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UsersDeleteConfirm_Title() As String
            Get
                Return ResourceManager.GetString("UsersDeleteConfirm_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UsersFingerprintsDeleteConfirm_TextFormat() As String
            Get
                Return ResourceManager.GetString("UsersFingerprintsDeleteConfirm_TextFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UsersFoundInDeviceFormat() As String
            Get
                Return ResourceManager.GetString("UsersFoundInDeviceFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UsersInfoFormat() As String
            Get
                Return ResourceManager.GetString("UsersInfoFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UsersOfFormat() As String
            Get
                Return ResourceManager.GetString("UsersOfFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UsersReceiveErrorFormat() As String
            Get
                Return ResourceManager.GetString("UsersReceiveErrorFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UsersReceiveSummary_Title() As String
            Get
                Return ResourceManager.GetString("UsersReceiveSummary_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UsersReceiveSummaryFormat() As String
            Get
                Return ResourceManager.GetString("UsersReceiveSummaryFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UsersRegistryFileAlreadyPresentMessage_TextFormat() As String
            Get
                Return ResourceManager.GetString("UsersRegistryFileAlreadyPresentMessage_TextFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UsersRegistryFileAlreadyPresentMessage_Title() As String
            Get
                Return ResourceManager.GetString("UsersRegistryFileAlreadyPresentMessage_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UsersSentKOMessage_Text() As String
            Get
                Return ResourceManager.GetString("UsersSentKOMessage_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UsersSentOKMessage_Text() As String
            Get
                Return ResourceManager.GetString("UsersSentOKMessage_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UsersSentReport_Title() As String
            Get
                Return ResourceManager.GetString("UsersSentReport_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UserWithTimbsDeleteConfirm_TextFormat() As String
            Get
                Return ResourceManager.GetString("UserWithTimbsDeleteConfirm_TextFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UserWithTimbsDeleteConfirm_Title() As String
            Get
                Return ResourceManager.GetString("UserWithTimbsDeleteConfirm_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property VerFormat() As String
            Get
                Return ResourceManager.GetString("VerFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WaitTermDHCP() As String
            Get
                Return ResourceManager.GetString("WaitTermDHCP", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WorkcodeDuplicatedMessage_TextFormat() As String
            Get
                Return ResourceManager.GetString("WorkcodeDuplicatedMessage_TextFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WorkcodeDuplicatedMessage_Title() As String
            Get
                Return ResourceManager.GetString("WorkcodeDuplicatedMessage_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WorkcodeReceiveFrom_Description() As String
            Get
                Return ResourceManager.GetString("WorkcodeReceiveFrom_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WorkcodeReceiveFrom_Title() As String
            Get
                Return ResourceManager.GetString("WorkcodeReceiveFrom_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WorkcodeReferencedCannotDelete_TextFormat() As String
            Get
                Return ResourceManager.GetString("WorkcodeReferencedCannotDelete_TextFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WorkcodeReferencedCannotDelete_Title() As String
            Get
                Return ResourceManager.GetString("WorkcodeReferencedCannotDelete_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WorkcodeReferencedMessage_TextFormat() As String
            Get
                Return ResourceManager.GetString("WorkcodeReferencedMessage_TextFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WorkcodeReferencedMessage_Title() As String
            Get
                Return ResourceManager.GetString("WorkcodeReferencedMessage_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Workcodes() As String
            Get
                Return ResourceManager.GetString("Workcodes", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WorkcodesDeleteConfirmMessage_Text() As String
            Get
                Return ResourceManager.GetString("WorkcodesDeleteConfirmMessage_Text", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WorkcodesDeleteConfirmMessage_Title() As String
            Get
                Return ResourceManager.GetString("WorkcodesDeleteConfirmMessage_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WorkcodeSendReport_Title() As String
            Get
                Return ResourceManager.GetString("WorkcodeSendReport_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WritingFingerprints() As String
            Get
                Return ResourceManager.GetString("WritingFingerprints", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WritingParameters() As String
            Get
                Return ResourceManager.GetString("WritingParameters", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WritingUsers() As String
            Get
                Return ResourceManager.GetString("WritingUsers", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Yes() As String
            Get
                Return ResourceManager.GetString("Yes", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
