' This is the main window of the terminal management program. At startup it builds the terminal
' images, applies the feature settings and shows the terminal list. It then either starts
' discovery through PELLERIA or marks the result as pending for AfterLoadTimer and OnAfterLoad,
' which wait until LoadingState leaves SplashScreen. Feature panels are swapped into ContentPanel
' through SetPanel, ClosePanel and ClearPanel. The active panel is never stored; CurrentPanel
' finds it by scanning ContentPanel.Controls. The default panel shows a virtual list of download
' batches, filled page by page from SQL built out of the Query fields, plus summary counts.
' Terminal commands from the context menu follow a confirm, connect, act pattern and disconnect in
' a Finally block.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.ComponentModel
Imports System.Net.NetworkInformation
Imports System.Net
Imports System.IO

Imports ZENMEFEN.Base
Imports ZENMEFEN.WinForms
Imports ZENMEFEN.Data
Imports ZENMEFEN.Drawing2
Imports ZENMEFEN.ZLib
Imports ZENMEFEN.WinForms.ZLib
Imports ZENMEFEN.Core
Imports ZENMEFEN.Logging
Imports ZENMEFEN.ChangeLog
Imports ZENMEFEN.WinForms.ChangeLog

Public Class MainForm

#Region "Properties"

#Region "Loading"

    ''' <summary>
    ''' The values are spaced and ordered so that code can compare stages with &lt; as well as =.
    ''' PELLERIA_DiscoveringEnd tests LoadingState &lt; Running and LoadingState &lt; TimerLoad.
    ''' </summary>
    Friend Enum LoadingStateEnum As Integer
        SplashScreen = 0
        WaitingTimerLoad = 10
        TimerLoad = 20
        Running = 30
    End Enum

    ''' <summary>
    ''' AfterLoadTimer_Tick does nothing while this is still SplashScreen. Once it has moved on, the
    ''' tick sets TimerLoad and then Running.
    ''' </summary>
    Friend LoadingState As LoadingStateEnum = LoadingStateEnum.SplashScreen
    ''' <summary>
    ''' Stays True until the Finally of MainForm_Load. While True,
    ''' TermsListView_SelectedIndexChanged neither opens nor notifies a panel.
    ''' RemoveDeviceToolStripButton_Click raises it again for the length of a removal.
    ''' </summary>
    Public Loading As Boolean = True
    ''' <summary>
    ''' Set when a discovery result must wait for the UI, or when discovery is not started at load.
    ''' OnAfterLoad clears it and decides whether to process the result; PELLERIA_DiscoveringEnd
    ''' clears it when it processes the result at once.
    ''' </summary>
    Private PELLERIADiscoveringProcessPending As Boolean = False

#End Region

#Region "Termlist"

    ''' <summary>
    ''' Declared WithEvents, so assigning it in MainForm_Load hooks the DiscoveringStart,
    ''' DeviceFound and DiscoveringEnd handlers to whichever instance is used.
    ''' </summary>
    Public WithEvents PELLERIA As ZTermsDiscoverer
    ''' <summary>
    ''' Assigned only when pen drive auto-detection is on, the UI is shown and AutoClose is off.
    ''' Otherwise it stays Nothing and no DriveMounted events arrive.
    ''' </summary>
    Public WithEvents DrvMonitor As DrivesMonitor

    Private Delegate Sub CheckUSBDriveDelegate()
    Private CheckUSBDriveMarshaller As CheckUSBDriveDelegate = AddressOf CheckUSBDrives

    Private Delegate Sub RefreshLVIDelegate(LVI As ListViewItem)
    ''' <summary>
    ''' Passed to BeginInvoke with a ListViewItem, so that RefreshLVI runs after the current event
    ''' handler has returned rather than inside it.
    ''' </summary>
    Private RefreshLVIMarshaller As RefreshLVIDelegate = AddressOf RefreshLVI

#End Region

#Region "QueryBase"

    ''' <summary>
    ''' Shared by GetQuery and GetCountQuery, so the row count and the pages come from the same
    ''' table.
    ''' </summary>
    Private Const QueryBase As String = "FROM DownloadBatches"

    ''' <summary>
    ''' Appended after "ORDER BY" in GetQuery; an empty string drops the ORDER BY clause altogether.
    ''' </summary>
    Private QueryOrderBy As String = "DateTime DESC"
    ''' <summary>
    ''' Concatenated right after QueryBase with no keyword added. A filter placed here must
    ''' therefore carry its own WHERE, and an empty string means no filter.
    ''' </summary>
    Private QueryWhere As String = ""

    ''' <summary>
    ''' Offset first, then row count. For example, StartIndex 40 and MaxRecords 20 give "LIMIT 40,
    ''' 20", which is rows 41 to 60 of the ordered result.
    ''' </summary>
    Private Const QueryLimit As String = "LIMIT {0}, {1}"

#End Region

#Region "DownloadBatchesListview"

    ''' <summary>
    ''' List index of CacheItems(0). RetrieveVirtualItem subtracts it from the requested index to
    ''' find the cached item.
    ''' </summary>
    Private CacheItemsFirstIndex As Integer = 0
    ''' <summary>
    ''' Holds only the range last requested by CacheVirtualItems. Each request replaces the whole
    ''' content instead of merging with it.
    ''' </summary>
    Private CacheItems As List(Of ListViewItem) = New List(Of ListViewItem)

#End Region

#End Region

#Region "Events"

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub

    ''' <summary>
    ''' Returns a new 32bpp ARGB bitmap the size of Image. It draws Image at the origin and then
    ''' Icon in the bottom-right corner with a 1 pixel margin. For example, a 128x128 image with a
    ''' 32x32 icon gets the icon at (95,95), covering pixels 95 to 126.
    ''' </summary>
    Private Function AddIconToImage(Image As Bitmap, Icon As Bitmap) As Bitmap
        Dim Rit As New Bitmap(Image.Width, Image.Height, Imaging.PixelFormat.Format32bppArgb)

        Using G As Graphics = Graphics.FromImage(Rit)
            G.DrawImage(Image, 0, 0)
            G.DrawImage(Icon, Image.Width - Icon.Width - 1, Image.Height - Icon.Height - 1)
        End Using

        Return Rit
    End Function

    ''' <summary>
    ''' Only a user close disposes the drive monitor. For any other close reason the reference is
    ''' just dropped.
    ''' </summary>
    Private Sub MainForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        Select Case e.CloseReason
            Case CloseReason.UserClosing
                If DrvMonitor IsNot Nothing Then
                    DrvMonitor.Dispose()
                    DrvMonitor = Nothing
                End If
            Case Else
                DrvMonitor = Nothing
        End Select

    End Sub


    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim FunctionalityLevel As FunctionalityLevelEnum

        Try
            ' Set first. RemoveDeviceToolStripButton_Click later calls ClearPanel through
            ' MainModule.MainFrm.
            MainFrm = Me

            'Title And icon
            Text = String.Format("{0} ver.{1}", Custom.SoftwareName, My.Application.Info.Version.ToString)

            'Trattamento PELLERIACom/EasyPre version
            FunctionalityLevel = Custom.FunctionalityLevel
            ' PWZCOM hides the punch-edit and card buttons and EASYPRE keeps them; any other level
            ' leaves both as they are.
            Select Case FunctionalityLevel
                Case FunctionalityLevelEnum.PWZCOM
                    TimbEditToolStripButton.Visible = False
                    CartelliniToolStripButton.Visible = False
                Case FunctionalityLevelEnum.EASYPRE
                    'Do nothing
            End Select

            ' Each help menu item appears only when Custom provides something for it to open.
            GuidaInLineaToolStripMenuItem.Visible = (Custom.GuideFilename <> "")
            RichiediAssistenzaToolStripMenuItem.Visible = (Custom.SupportEMail <> "" OrElse Custom.SupportURL <> "")
            ControllaAggiornamentiToolStripMenuItem.Visible = Custom.EnableAutoupdate
            PaginaWebAggiornamentiToolStripMenuItem.Visible = (Custom.UpdatesURL <> "")

            ' Aggiunta immagini terminali all'ImageList
            For Each Model As String In ZLib.ZTerm.Models
                ' One image per known model, keyed by the model name and rendered at the image
                ' list width. CreateLVI uses DeviceModel as the key, so model names must match
                ' these keys.
                TermsImageList.Images.Add(Model, WinForms.ZLib.Utils.GetDeviceImage(Model, TermsImageList.ImageSize.Width, Imaging.PixelFormat.Format32bppArgb))
            Next

            ' Immagine sconosciuta
            TermsImageList.Images.Add("Unknown", My.Resources.Question128)

            ' Sulle immagini appena caricate, esegue il processo di creazione dei
            ' corrispondenti overlay debug, icona exclamation in sovrimpressione
            Dim ModelKeys(TermsImageList.Images.Count - 1) As String
            ' The keys are copied to an array before looping, because the loop adds images.
            ' Enumerating the live Keys collection would change it mid-iteration, and the copy
            ' limits this pass to the images present now.
            TermsImageList.Images.Keys.CopyTo(ModelKeys, 0)
            For Each Model As String In ModelKeys
                ' With N base images (the models plus "Unknown"), this adds N "-DBG" variants, so
                ' the list now holds 2N images.
                TermsImageList.Images.Add(Model & "-DBG", AddIconToImage(DirectCast(TermsImageList.Images(Model), Bitmap), My.Resources.Exclamation32))
            Next

            ' Sulle immagini appena caricate, esegue il processo di creazione dei
            ' corrispondenti overlay per dispositivi inattivi, rendendole trasparenti
            Dim TransparentColor As Color = Color.FromArgb(200, SystemColors.Window)
            ' The array is resized to the new count of 2N, so the inactive pass covers both plain
            ' and "-DBG" images and ends with 4N keys. A model M thus has M, M-DBG, I_M and
            ' I_M-DBG, which is the same order of prefix and suffix that CreateLVI builds.
            ReDim ModelKeys(TermsImageList.Images.Count - 1)
            TermsImageList.Images.Keys.CopyTo(ModelKeys, 0)
            For Each Model As String In ModelKeys
                TermsImageList.Images.Add("I_" & Model, BitmapEffects.AlphaColorize(DirectCast(TermsImageList.Images(Model), Bitmap), TransparentColor))
            Next

            If MainModule.StartParams.Debug = True Then
                AddLog(EventType.Debug, "MainForm.Load. AutoScaleFactor = " & Me.AutoScaleFactor.ToString & " , AutoScaleDimensions = " & Me.CurrentAutoScaleDimensions.ToString & ", UI.GetScaleFactor = " & UI.GetScaleFactor(Nothing) & ", 32 size => " & 32 * UI.GetScaleFactor(Nothing))
            End If

            UI.RegisterToolStrip(MainToolStrip, 32)
            UI.RegisterToolStrip(TermsToolStrip, 32)

            UI.RegisterControl(RefreshButton, My.Resources.Refresh64)

            UI.RegisterForm(Me)

            'Lista terminali, etc...
            RefreshTermList()
            RefreshDefaultPanelInfo()

            'Deprecato FirstExec
            FirstExec = (CInt(MyRegKey.GetValue("FirstExec", 1)) = 1)
            MyRegKey.SetValue("FirstExec", 0)

            'Check for udates
            Updates = App.GetVersionUpdate()
            ' The "since last version" changelog item is usable only when the version check
            ' reports an upgrade.
            SoloDallultimaVersioneToolStripMenuItem.Enabled = Updates.IsUpgrade

            'Gestione monitor USB
            If Config.AutoDetectPenDrive AndAlso MainModule.StartParams.ShowUI AndAlso Not MainModule.StartParams.AutoClose Then
                DrvMonitor = New DrivesMonitor(Me)
            End If

            'Ricerca terminali
            If MainModule.PELLERIA IsNot Nothing Then
                Me.PELLERIA = MainModule.PELLERIA
            Else
                Me.PELLERIA = New ZTermsDiscoverer(Me, ZTermUDP.StandardPort)
            End If
            ' Discovery starts here only if DiscoveredDevices is still Nothing. Otherwise, for
            ' example when devices were already discovered, the pending flag and the timer hand
            ' the work to OnAfterLoad. OnAfterLoad then processes PELLERIA.Devices only under the
            ' same three configuration conditions.
            If Config.AutoDetectAtStart AndAlso MainModule.StartParams.ShowUI AndAlso Not MainModule.StartParams.AutoClose AndAlso DiscoveredDevices Is Nothing Then
                AddLog(EventType.Info, "Inizio rilevazione terminali...")
                Me.PELLERIA.StartDiscover(3000)
            Else
                PELLERIADiscoveringProcessPending = True
                AfterLoadTimer.Enabled = True
            End If

            'Applicazione configurazione
            ApplyConfig()

            'Finale
            AddLog(EventType.Info, "Programma avviato. Ver: " & AppVersion & ", UI.EnableDPIProcessing: off")

        Catch ex As Exception
            ' Loading errors are reported, not rethrown, so the form still opens.
            ElabEx(ex, String.Format(My.Resources.Lang.FormLoadingErrorFormat, Me.Name))

        Finally
            ' In Finally, so selection changes start driving panels even when loading failed
            ' partway.
            Loading = False
        End Try
    End Sub

    '''<summary>Controlla se ci dono dei drive USB già montati</summary>
    Private Sub CheckUSBDrives()
        ' Each removable drive already present is passed to DrvMonitor_DriveMounted as if it had
        ' just been mounted, so it gets the same USB import prompt.
        For Each Drv As IO.DriveInfo In My.Computer.FileSystem.Drives
            If Drv.DriveType = DriveType.Removable Then
                DrvMonitor_DriveMounted(DrvMonitor, New DriveMountEventArgs(Drv))
            End If
        Next
    End Sub

#End Region

#Region "Panels"

    ''' <summary>
    ''' Returns False and changes nothing when the current panel refuses to close. Otherwise the new
    ''' panel receives OnPanelLoading before it is added to ContentPanel. It receives OnPanelLoaded
    ''' after it is added and after the terminal list visibility is set, and DefaultPanel is hidden
    ''' last.
    ''' </summary>
    Public Function SetPanel(Panel As PanelBase, ShowDeviceList As Boolean) As Boolean
        If Not ClosePanel() Then Return False

        'Disbling all buttons
        For Each item As ToolStripItem In MainToolStrip.Items
            ' Exact type comparison: only items whose type is exactly ToolStripButton are
            ' unchecked, not subclasses of it.
            If item.GetType Is GetType(ToolStripButton) Then
                DirectCast(item, ToolStripButton).Checked = False
            End If
        Next

        'Loading new panel
        Panel.Dock = DockStyle.Fill
        Panel.Visible = True
        Panel.OnPanelLoading()

        'Updating UI
        ContentPanel.Controls.Add(Panel)
        ' Visibility is written only when it differs from ShowDeviceList.
        If TermsPanel.Visible <> ShowDeviceList Then
            TermsPanel.Visible = ShowDeviceList
        End If
        Panel.OnPanelLoaded()
        DefaultPanel.Visible = False

        Return True
    End Function

    ''' <summary>
    ''' Loops until CurrentPanel finds no panel, so every PanelBase in ContentPanel is offered the
    ''' close in turn. Returns False at the first panel whose OnClosing returns False, leaving it
    ''' and any later panels in place. With no panel at all it returns True at once.
    ''' </summary>
    Public Function ClosePanel() As Boolean
        While CurrentPanel IsNot Nothing

            'Ask to close
            Dim CP As PanelBase = CurrentPanel
            ' OnClosing is the veto point. SetPanel, ClearPanel and MainForm_FormClosing all stop
            ' when it returns False.
            If Not CP.OnClosing Then
                Return False
            End If

            'Close
            If CurrentPanel IsNot Nothing Then
                ContentPanel.Controls.Remove(CurrentPanel)
            End If
            ' OnClosed runs after the panel has left ContentPanel and before its disposal is
            ' queued.
            CP.OnClosed()
            ' Disposed once this event is over: under Mono a panel disposed during its own Load is loaded again.
            BeginInvoke(New MethodInvoker(AddressOf CP.Dispose))
        End While

        Return True
    End Function

    ''' <summary>
    ''' Same veto rule as SetPanel. On success the device list is refreshed without forcing, the
    ''' terminal list and DefaultPanel are shown, and every toolbar button is unchecked.
    ''' </summary>
    Public Function ClearPanel() As Boolean
        'Check and close current panel
        If Not ClosePanel() Then Return False
        RefreshTermList()

        'Adjusting termslist
        TermsPanel.Visible = True

        'Disbling all buttons
        For Each item As ToolStripItem In MainToolStrip.Items
            If item.GetType Is GetType(ToolStripButton) Then
                DirectCast(item, ToolStripButton).Checked = False
            End If
        Next

        'Updating UI
        DefaultPanel.Visible = True

        Return True
    End Function

    ''' <summary>
    ''' Returns the first control in ContentPanel whose type derives from PanelBase, or Nothing.
    ''' IsSubclassOf is False for PanelBase itself, so only instances of derived panel types are
    ''' found.
    ''' </summary>
    Public ReadOnly Property CurrentPanel As PanelBase
        Get
            Dim Rit As PanelBase = Nothing
            Dim PanType As Type = GetType(PanelBase)

            For Each Ctrl As Control In ContentPanel.Controls
                If Ctrl.GetType.IsSubclassOf(PanType) Then
                    Rit = DirectCast(Ctrl, PanelBase)
                    Exit For
                End If
            Next

            Return Rit
        End Get
    End Property

#End Region

#Region "Discover"

    ''' <summary>
    ''' Handles the end of discovery in three steps. It removes already known terminals, lets the
    ''' user pick and enroll new ones, and on a database with no users imports users from the newly
    ''' added terminals. Its Finally restores the controls that were disabled while discovery ran.
    ''' </summary>
    Private Sub PELLERIADiscoveringEndProcess()
        Dim NewTerms As New ZTermList
        Dim NewTermCount As Integer = 0
        Dim NewTermsList As ZTermList = Nothing
        Dim TermsUserImportedCount As Integer
        Dim TermsHasUsersCount As Integer
        Dim DBUsers As DBUsersList

        Try
            'Filtrazione terminali già presenti in lista
            While NewTermCount < PELLERIA.Devices.Count
                If Terms.ContainsDevice(PELLERIA.Devices(NewTermCount)) Then
                    PELLERIA.Devices.RemoveAt(NewTermCount)
                Else
                    NewTermCount += 1
                End If
            End While

            'Dialog selezione terminali
            If PELLERIA.Devices.Count > 0 Then
                ' The dialog lists the filtered PELLERIA devices with all of them checked in
                ' advance.
                Using DeviceDialog As New WinForms.ZLib.DevicesDialog(PELLERIA, My.Resources.Lang.NewDevicesFound_Title, My.Resources.Lang.NewDevicesFound_Description, True, False)
                    DeviceDialog.CheckAll()
                    If DeviceDialog.ShowDialog = DialogResult.OK Then
                        NewTermsList = DeviceDialog.SelectedDevices
                        For Each Term As ZTerm In NewTermsList
                            Try
                                ' A failed connection throws out of this loop to the outer Catch,
                                ' so the selected terminals after it are not handled.
                                If Term.Connect(0) <> ConnectResult.OK Then Throw New ApplicationException(My.Resources.Lang.ConnectionError)

                                ' On an installation ID mismatch the user chooses. OK re-enrolls
                                ' the terminal; Cancel skips it, and the Finally still disconnects
                                ' it.
                                If Not Functions.CheckInstallationID(Term) Then
                                    If MessageBox.Show(Me, String.Format(My.Resources.Lang.DifferentInstallationID_AddTerm_Text, Term.StandardName), My.Resources.Lang.DifferentInstallationID_AddTerm_Title, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.OK Then

                                        'Forced enrollment
                                        SetInstallationID(Term)
                                    Else
                                        Continue For
                                    End If
                                End If

                                'Add
                                Terms.AddDevice(Term, True, True)
                                NewTerms.Add(Term)

                            Finally
                                Term.Disconnect(False)
                            End Try
                        Next Term
                        ' From here NewTermsList holds only the terminals actually added. If the
                        ' dialog was cancelled it is still Nothing.
                        NewTermsList = NewTerms
                    End If
                End Using
            End If

            'Terms users download
            If Custom.FunctionalityLevel >= FunctionalityLevelEnum.EASYPRE Then
                DBUsers = DB.GetAllUsers()

                ' The import runs only as a first acquisition: there must be newly added terminals
                ' and no users in the database.
                If NewTermsList IsNot Nothing AndAlso NewTermsList.Count > 0 AndAlso DBUsers.Count = 0 Then
                    AddLog(EventType.Info, "Prima acquisizione dai terminali rilevati...")

                    'Terms users download
                    Using PBar As New DevicesProgressDialog(NewTermsList, My.Resources.Lang.ReceivingUsers_Title, False, False)

                        PBar.Show(Me)
                        ' Four progress steps per terminal: connect, fingerprints, read users and
                        ' import. Three terminals give a maximum of 12.
                        PBar.ProgressMax = 4 * NewTermsList.Count

                        ' Number of terminals already handled. On failure, ProgressValue jumps to
                        ' the end of the failing terminal's four-step slot; a failure on the
                        ' second terminal (ProgressBase 1) sets 8.
                        Dim ProgressBase As Integer = 0
                        For Each Term As ZTerm In NewTermsList
                            Try
                                'Begin transaction in order to import users...
                                PBar.CurrentTerm = Term
                                PBar.Status = String.Format(My.Resources.Lang.ConnectingToFormat, Term.StandardName)
                                ' One transaction per terminal, committed after its import and
                                ' rolled back in Catch. Each terminal's users are therefore saved
                                ' together or not at all.
                                MainModule.DM.CreateTransaction()
                                If Term.Connect(0) <> ConnectResult.OK Then Throw New ApplicationException(My.Resources.Lang.ConnectionError)
                                PBar.ProgressIncrease()

                                'Fingerprints
                                If FingerprintSensorAvailable(Term) Then
                                    PBar.Status = String.Format(My.Resources.Lang.ReceivingFingerprintsFormat, Term.StandardName)
                                    Term.ReadFingerprints()
                                End If
                                ' Counted even when the terminal has no fingerprint sensor, so the
                                ' four steps per terminal stay aligned.
                                PBar.ProgressIncrease()

                                'Users
                                PBar.Status = String.Format(My.Resources.Lang.ReceivingUsersFormat, Term.StandardName)
                                Term.ReadUsers()
                                PBar.ProgressIncrease()

                                'Import
                                PBar.Status = String.Format(My.Resources.Lang.ImportingUsersFormat, Term.StandardName)
                                Dim UserNameLen As Integer = Term.UserNameMaxLength
                                For Each User As UserInfo In Term.Users
                                    ' Users flagged by IsPWAdminUser are neither imported nor
                                    ' counted.
                                    If Not User.IsPWAdminUser Then
                                        ' Matched by code against the list loaded before the loop.
                                        ' A code that already exists is counted as found but not
                                        ' imported, and the existing database user is left
                                        ' unchanged.
                                        If DBUsers.GetByCode(User.Code, Nothing) Is Nothing Then
                                            Dim DBU As DBUserInfo = DBUserInfo.GetFromTermUser(User, False)

                                            DBU.Save()
                                            TermsUserImportedCount += 1
                                        Else
                                            TermsHasUsersCount += 1
                                        End If
                                    End If
                                Next
                                PBar.ProgressIncrease()

                                'Commit transaction on import users...
                                MainModule.DM.CommitTransaction()
                                Term.Disconnect(False)

                            Catch ex As Exception
                                MainModule.DM.RollBackTransaction()
                                Term.Disconnect(False)
                                PBar.SetTermError(Term)
                                AddLog(EventType.Warning, String.Format(My.Resources.Lang.ErrorImportingUsersFormat, Term.StandardName), ex)
                                PBar.ProgressValue = (ProgressBase + 1) * 4
                            End Try
                            ProgressBase += 1
                        Next Term
                    End Using

                    'Notification and logging
                    If TermsUserImportedCount > 0 Then
                        MessageBox.Show(String.Format(My.Resources.Lang.NewUsersDevices_MessageFormat, TermsUserImportedCount), My.Resources.Lang.NewUsersDevices_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    If TermsHasUsersCount > 0 Then
                        MessageBox.Show(String.Format(My.Resources.Lang.NotImportedUsers_MessageFormat, TermsHasUsersCount), My.Resources.Lang.NotImportedUsers_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                    AddLog(EventType.Info, "Prima acquisizione dai terminali rilevati conclusa. Importati " & TermsUserImportedCount & " utenti. Utenti trovati ma ignorati: " & TermsHasUsersCount)
                End If
            End If

            AddLog(EventType.Info, "Rilevazione terminali conclusa")

        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorAddingFoundDevices)

        Finally
            ' Re-enables what PELLERIA_DiscoveringStart disabled, whatever the outcome.
            AddDeviceToolStripButton.Enabled = True
            TermsListView.LabelEdit = True
            StatusLabel.Text = My.Resources.Lang.Ready

        End Try

    End Sub

    ''' <summary>
    ''' Disables adding devices while discovery runs; PELLERIADiscoveringEndProcess re-enables it in
    ''' its Finally.
    ''' </summary>
    Private Sub PELLERIA_DiscoveringStart(sender As Object, e As EventArgs) Handles PELLERIA.DiscoveringStart
        AddDeviceToolStripButton.Enabled = False
        StatusLabel.Text = My.Resources.Lang.DiscoverInProgress
    End Sub

    Private Sub PELLERIA_DeviceFound(sender As Object, e As DeviceFoundEventArgs) Handles PELLERIA.DeviceFound
    End Sub

    ''' <summary>
    ''' Before Running, the result is held in PELLERIADiscoveringProcessPending. The timer is
    ''' re-enabled only if loading has not yet reached TimerLoad; at TimerLoad it is not, and the
    ''' flag is just left set. From Running on, the result is processed at once.
    ''' </summary>
    Private Sub PELLERIA_DiscoveringEnd(sender As Object, e As EventArgs) Handles PELLERIA.DiscoveringEnd
        If LoadingState < LoadingStateEnum.Running Then
            'Primo avvio: arriva la fine della ricerca prima del termine del caricamento dell'UI. Dobbiamo attendere con il dialog per la selezione dei terminali.
            PELLERIADiscoveringProcessPending = True
            StatusLabel.Text = My.Resources.Lang.DiscoverEndedWaitingForUser
            If LoadingState < LoadingStateEnum.TimerLoad Then AfterLoadTimer.Enabled = True
        Else
            PELLERIADiscoveringProcessPending = False
            PELLERIADiscoveringEndProcess()
        End If

    End Sub

#End Region

#Region "Terms ListView"

    ''' <summary>Ricarica la lista terminali dalla classe di gestione (ZTerms)</summary>
    ''' <param name="Force">Se True, ricarica obbligatoriamente la lista, senza controllare se sia cambiata</param>
    Public Sub RefreshTermList(Optional Force As Boolean = False)
        ' The selected terminal is kept by reference, so the same object can be reselected after
        ' the list is rebuilt.
        Dim SelectedDevice As ZTerm = DirectCast(If(TermsListView.SelectedIndices.Count > 0 AndAlso TermsListView.SelectedIndices(0) > -1, TermsListView.SelectedItems(0).Tag, Nothing), ZTerm)
        Dim DiffFound As Boolean = Force

        ' Only cheap differences are checked: the item count against what should be visible, and
        ' each item's "-DBG" suffix against IsLogActive. A change of name or model with the same
        ' count does not trigger a rebuild unless Force is True.
        If Not Force Then
            'Esamina numero elementi
            If InactiveShowCheckBox.Checked Then
                If Terms.Devices.Count <> TermsListView.Items.Count Then
                    DiffFound = True
                End If
            Else
                ' With inactive terminals hidden, the count compared is the number of active
                ' devices. For example, 5 devices with 1 inactive should give 4 items.
                If Terms.GetActiveDevices(TriState.UseDefault, TriState.UseDefault).Count <> TermsListView.Items.Count Then
                    DiffFound = True
                End If
            End If

            'Elemento per elemento, esamina i parametri variabili
            If Not DiffFound Then
                For Each LVI As ListViewItem In TermsListView.Items
                    'Check debug
                    If LVI.ImageKey.EndsWith("-DBG") <> DirectCast(LVI.Tag, ZTerm).IsLogActive Then
                        DiffFound = True
                        Exit For
                    End If
                Next
            End If
        End If

        'Infine, ricarica se necessario...
        If DiffFound Then
            ' After Clear, CreateLVI finds no existing item for a terminal, so it always adds a
            ' new one.
            TermsListView.Items.Clear()
            TermsListView.BeginUpdate()
            Try
                For Each Term As ZTerm In Terms.Devices
                    If InactiveShowCheckBox.Checked OrElse Term.Info.Active Then
                        Dim TermLVI As ListViewItem = CreateLVI(Term)

                        If Term Is SelectedDevice Then
                            TermLVI.Selected = True
                        End If
                    End If
                Next Term
            Catch ex As Exception
                ElabEx(ex, My.Resources.Lang.ErrorRefreshingDevicesList)
            Finally
                ' In Finally, so the list is never left in update mode when a CreateLVI call
                ' fails.
                TermsListView.EndUpdate()
            End Try
        End If
    End Sub

    ''' <summary>Ritorna un oggetto ListViewItem essociato al terminale cercandolo all'interno della lista</summary>
    Friend Function GetTermLVI(Term As ZTerm) As ListViewItem
        For Each LVI As ListViewItem In TermsListView.Items
            If LVI.Tag Is Term Then Return LVI
        Next LVI

        Return Nothing
    End Function

    ''' <summary>Crea un oggetto ListViewItem da un terminale e lo aggiunge alla lista.</summary>
    Friend Function CreateLVI(Term As ZTerm) As ListViewItem
        Dim Rit As ListViewItem = GetTermLVI(Term)
        Dim ImageKey As String
        Dim ItemName As String

        'Impostazione immagine
        If Term.DeviceModelRequested Then
            ImageKey = Term.DeviceModel(False)
        Else
            ImageKey = "Unknown"
        End If
        If Not Term.Info.Active Then ImageKey = "I_" & ImageKey
        If Term.IsLogActive Then ImageKey = ImageKey & "-DBG"

        'Impostazione Nome/standard name
        If Term.Info.IsPush Then
            ItemName = Term.Name
        Else
            ItemName = Term.StandardName
        End If

        If Rit Is Nothing Then
            'Aggiunta nuovo item
            Rit = New ListViewItem(ItemName, ImageKey) With {
                .Tag = Term
            }
            TermsListView.Items.Add(Rit)
        Else
            'Aggiornamento
            Rit.Text = ItemName
            Rit.ImageKey = ImageKey
        End If

        'Colore testo in base al terminale attivo o inattivo
        If Term.Info.Active Then
            Rit.ForeColor = SystemColors.WindowText
        Else
            ' Inactive terminals use a mix of WindowText and Window at 0.8 instead of plain
            ' WindowText.
            Rit.ForeColor = Colors.Mix(SystemColors.WindowText, SystemColors.Window, 0.8F)
        End If

        Return Rit
    End Function

    ''' <summary>Rimuove l'icona/elemento associato al terminale</summary>
    Friend Function RemoveLVI(Term As ZTerm) As Boolean
        Dim LVIToRemove As ListViewItem = Nothing

        For Each LVI As ListViewItem In TermsListView.Items
            If LVI.Tag Is Term Then
                LVIToRemove = LVI
                Exit For
            End If
        Next LVI

        If LVIToRemove IsNot Nothing Then
            LVIToRemove.Remove()
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Resets only the text, using the same Name or StandardName rule as CreateLVI. It undoes the
    ''' raw name shown during a label edit; the image and colour are left untouched.
    ''' </summary>
    Private Sub RefreshLVI(LVI As ListViewItem)
        Dim Term As ZTerm = DirectCast(LVI.Tag, ZTerm)

        LVI.Text = If(Term.Info.IsPush, Term.Name, Term.StandardName)
    End Sub

    ''' <summary>Renames a device name</summary>
    ''' <returns>True if seccessful</returns>
    Public Function SetName(Term As ZTerm, Name As String) As Boolean
        Dim OldName As String = Term.StandardName

        Try
            If Term.Info.IsPush Then
                'Push device
                Term.SetData(True, Nothing, Nothing, Nothing, Nothing, Nothing, Name, Nothing)
                DB.SaveTerm(Term)
                AddLog(EventType.Info, "Terminale " & OldName & " rinominato in " & Name)
                Return True
            ElseIf Term.Connect(0) = ConnectResult.OK Then
                'Setting name
                Term.Name = Name
                DB.SaveTerm(Term)
                AddLog(EventType.Info, "Terminale " & OldName & " rinominato in " & Name)
                Return True
            Else
                AddLog(EventType.Warning, Term, "Non è stato possibile collegarsi al terminale per rinominarlo")
                Return False
            End If

        Catch ex As Exception
            ElabEx(ex, String.Format(My.Resources.Lang.ErrorRenamingDeviceFormat, If(OldName, "")))
            Return False

        Finally
            Term.Disconnect(False)
        End Try
    End Function

    Private Sub TermsListView_AfterLabelEdit(sender As Object, e As LabelEditEventArgs) Handles TermsListView.AfterLabelEdit
        Dim LVI As ListViewItem = TermsListView.Items.Item(e.Item)
        Dim Term As ZTerm = DirectCast(LVI.Tag, ZTerm)

        Try
            ' Label is Nothing when the edit was cancelled or left unchanged. Exit Sub inside the
            ' Try still runs the Finally, so the refresh is queued anyway.
            If e.Label Is Nothing Then Exit Sub

            ' Under Mono the edit box keeps the line break of the Enter that ends the edit.
            If Not SetName(Term, e.Label.Replace(vbLf, "")) Then
                ' Cancelling the edit keeps the old text when the rename failed.
                e.CancelEdit = True
            End If

        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorChangingDeviceName)

        Finally
            ' Queued rather than called directly: AfterLabelEdit fires before the ListView commits
            ' the typed label, which would overwrite an immediate refresh.
            BeginInvoke(RefreshLVIMarshaller, LVI)

        End Try
    End Sub

    ''' <summary>
    ''' For non-push terminals the item shows StandardName but editing starts from the raw Name.
    ''' Push terminals already show Name.
    ''' </summary>
    Private Sub TermsListView_BeforeLabelEdit(sender As Object, e As LabelEditEventArgs) Handles TermsListView.BeforeLabelEdit
        Dim LVI As ListViewItem = TermsListView.Items.Item(e.Item)
        Dim Term As ZTerm = DirectCast(LVI.Tag, ZTerm)

        Try
            If Not Term.Info.IsPush Then
                LVI.Text = Term.Name
            End If

        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorChangingDeviceName)
        End Try
    End Sub

    ''' <summary>
    ''' While Loading is False, a selection with no open panel opens TermInfoPanel with the terminal
    ''' list shown. Otherwise the open panel is told about the change.
    ''' </summary>
    Private Sub TermsListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TermsListView.SelectedIndexChanged
        Dim TermPanel As PanelBase

        If Not Loading Then
            TermPanel = CurrentPanel
            If TermPanel Is Nothing Then
                SetPanel(New TermInfoPanel, True)
            Else
                TermPanel.OnSelectedDeviceChange()
            End If
        End If
    End Sub

#End Region

#Region "ToolStrip/Menu righe di comando"

    ''' <summary>
    ''' Toggle pattern shared by the feature buttons: an unchecked button opens its panel, and a
    ''' checked one returns to the default panel.
    ''' </summary>
    Private Sub UsersToolStripButton_Click(sender As Object, e As EventArgs) Handles UsersToolStripButton.Click
        If Not UsersToolStripButton.Checked Then
            SetPanel(New UsersPanel, False)
        Else
            ClearPanel()
        End If
    End Sub

    Private Sub ConfigToolStripButton_Click(sender As Object, e As EventArgs) Handles ConfigToolStripButton.Click
        If Not ConfigToolStripButton.Checked Then
            SetPanel(New ConfigPanel, False)
        Else
            ClearPanel()
        End If
    End Sub

#End Region

#Region "TermsListView Context menu"

    ''' <summary>
    ''' Does nothing without a selection. On OK the list is rebuilt with Force and the default panel
    ''' is shown again.
    ''' </summary>
    Private Sub ConfiguraToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConfiguraToolStripMenuItem.Click
        If Not (TermsListView.SelectedIndices.Count <> 0 AndAlso TermsListView.SelectedIndices(0) <> -1) Then Exit Sub
        Dim SelectedTerm As ZTerm = DirectCast(TermsListView.SelectedItems(0).Tag, ZTerm)

        Using Dlg As New TermConfigDialog(SelectedTerm)
            If Dlg.ShowDialog(Me) = DialogResult.OK Then
                RefreshTermList(True)
                ClearPanel()
            End If
        End Using

    End Sub

    Private Sub AggiungiToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AggiungiToolStripMenuItem.Click
        AddDeviceToolStripButton.PerformClick()
    End Sub

    ''' <summary>
    ''' PerformClick raises Click only when the button is enabled, and the context menu's Opening
    ''' handler enables it only for a single selection.
    ''' </summary>
    Private Sub RimuoviToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RimuoviToolStripMenuItem.Click
        RemoveDeviceToolStripButton.PerformClick()
    End Sub

    Private Sub SynchroToolStripButton_Click(sender As Object, e As EventArgs) Handles SynchroToolStripButton.Click
        Functions.SynchronizeAll(False)
    End Sub

    ''' <summary>
    ''' Returns the first selected item's terminal, or Nothing when nothing is selected.
    ''' </summary>
    Public ReadOnly Property SelectedTerm As ZTerm
        Get
            If TermsListView.SelectedItems.Count = 0 Then Return Nothing

            Return DirectCast(TermsListView.SelectedItems(0).Tag, ZTerm)
        End Get
    End Property

    Private Sub AttivaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AttivaToolStripMenuItem.Click
        Dim DevTag As ZTerm = SelectedTerm

        DevTag.Info.Active = True
        DevTag.Save()

        ' The item already exists, so CreateLVI only updates its image key and text colour to the
        ' active look.
        CreateLVI(DevTag)
    End Sub

    Private Sub DisattivaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DisattivaToolStripMenuItem.Click
        Dim LVI As ListViewItem = TermsListView.SelectedItems(0)
        Dim DevTag As ZTerm = SelectedTerm

        DevTag.Info.Active = False
        DevTag.Save()

        ' With inactive terminals hidden, the visible count no longer matches, so RefreshTermList
        ' rebuilds the list without this terminal. Otherwise the item is restyled in place.
        If Not InactiveShowCheckBox.Checked Then
            RefreshTermList()
        Else
            CreateLVI(DevTag)
        End If

    End Sub

#End Region

#Region "ToolStrip/Menu download"

    Private Sub TimbDownloadToolStripButton_Click(sender As Object, e As EventArgs) Handles TimbDownloadToolStripButton.Click
        Try
            Functions.ScaricoTimbrature(True, False, TriState.UseDefault, My.Resources.Lang.ManualDownload)

        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorReceivingPunches)

        Finally
            ' In Finally, so the summary panel reflects whatever was downloaded even if the
            ' download failed partway.
            MainModule.DM.CloseConnection()
            RefreshDefaultPanelInfo()
        End Try
    End Sub

    Private Sub InactiveShowCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles InactiveShowCheckBox.CheckedChanged
        RefreshTermList()
    End Sub

    Private Sub TimbsToolStripButton_Click(sender As Object, e As EventArgs) Handles TimbsToolStripButton.Click
        If Not TimbsToolStripButton.Checked Then
            SetPanel(New TimbsPanel, False)
        Else
            ClearPanel()
        End If
    End Sub

#End Region

#Region "DefaultPanel info e elementi"

    ''' <summary>
    ''' Setting VirtualListSize from the count query makes the ListView request its rows again
    ''' through CacheVirtualItems and RetrieveVirtualItem.
    ''' </summary>
    Public Sub RefreshBatches()
        Try
            DownloadBatchesListView.VirtualListSize = CInt(MainModule.DM.ExecuteScalar(GetCountQuery, 0))
            DownloadBatchesListView.Refresh()
        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorLoadingDownloadBatchesList)
        End Try
    End Sub

    Private Function GetListViewItem(DR As DataRow) As ListViewItem
        ' Seven columns: ID, date, OK devices, KO devices, punch count, description, and "Auto" or
        ' "Manuale" from IsAuto. Null device lists show as empty strings.
        Dim Rit As ListViewItem = New ListViewItem(New String() {CInt(DR("ID")).ToString("N0"), CDate(DR("DateTime")).ToString, CStr(IsNull(DR("OKDevices"), "")), CStr(IsNull(DR("KODevices"), "")), CInt(DR("TimbCount")).ToString("N0"), CStr(DR("Description")), If(CBool(DR("IsAuto")), "Auto", "Manuale")})
        ' Batches that brought punches are bold, and batches with any KO device are red. Tag keeps
        ' the source DataRow.
        If CInt(DR("TimbCount")) > 0 Then Rit.Font = New Font(DownloadBatchesListView.Font, FontStyle.Bold)
        If Not DR.IsNull("KODevices") AndAlso CStr(DR("KODevices")).Length > 0 Then Rit.ForeColor = Color.Red
        Rit.Tag = DR

        Return Rit
    End Function

    Private Function GetQuery(StartIndex As Integer, MaxRecords As Integer) As String

        ' With the defaults, a page of 20 from index 0 gives "SELECT * FROM DownloadBatches  ORDER
        ' BY DateTime DESC LIMIT 0, 20;". The empty QueryWhere leaves a harmless double space.
        Return "SELECT * " &
            QueryBase & " " &
            QueryWhere & " " &
            If(QueryOrderBy.Length > 0, "ORDER BY " & QueryOrderBy, "") & " " &
            String.Format(QueryLimit, StartIndex, MaxRecords) & ";"

    End Function

    Private Function GetCountQuery() As String

        ' Uses the same QueryBase and QueryWhere as GetQuery, so VirtualListSize matches the rows
        ' the pages can return.
        Return "SELECT COUNT(*) AS Num " &
            QueryBase & " " &
            QueryWhere & ";"

    End Function

    ''' <summary>
    ''' The hint range is inclusive, so the row count is EndIndex - StartIndex + 1; indexes 10 to 29
    ''' become LIMIT 10, 20. If the query fails, the cache stays empty and RetrieveVirtualItem
    ''' serves blank rows.
    ''' </summary>
    Private Sub DownloadBatchesListView_CacheVirtualItems(sender As Object, e As CacheVirtualItemsEventArgs) Handles DownloadBatchesListView.CacheVirtualItems
        CacheItemsFirstIndex = e.StartIndex
        Try
            CacheItems.Clear()
            For Each DR As DataRow In DM.GetDataTable(GetQuery(e.StartIndex, e.EndIndex - e.StartIndex + 1)).Rows
                CacheItems.Add(GetListViewItem(DR))
            Next DR
        Catch ex As Exception
            AddLog(EventType.Error, "Error DownloadBatchesListView_CacheVirtualItems(e.StartIndex = " & e.StartIndex & ", e.EndIndex = " & e.EndIndex & ")", ex)
        End Try

    End Sub

    Private Sub DownloadBatchesListView_RetrieveVirtualItem(sender As Object, e As RetrieveVirtualItemEventArgs) Handles DownloadBatchesListView.RetrieveVirtualItem
        Dim LVI As ListViewItem
        ' Position inside the cache. With a cache starting at 10, item 15 maps to CacheItems(5).
        Dim CII As Integer = e.ItemIndex - CacheItemsFirstIndex

        If CacheItems.Count = 0 OrElse CII < 0 OrElse CII >= CacheItems.Count Then
            ' A placeholder is always returned for rows outside the cache, because a virtual
            ' ListView raises an error when RetrieveVirtualItem leaves e.Item unset.
            e.Item = New ListViewItem(New String() {"", "", "", "", "", ""})
        Else
            LVI = CacheItems.Item(CII)
            e.Item = LVI
        End If
    End Sub

    ''' <summary>
    ''' Fills the default panel: optionally the batch list, then the punch count and date range,
    ''' user totals with inactive users, and the size of the database file. The connection is closed
    ''' in Finally.
    ''' </summary>
    Public Sub RefreshDefaultPanelInfo(Optional RefreshBatchesToo As Boolean = True)
        Try
            'Aggiornamento elenco
            If RefreshBatchesToo Then
                RefreshBatches()
            End If

            'Timbrature
            Dim TimbsTable As DataRow = MainModule.DM.GetDataRow("SELECT COUNT(*) AS Num, MIN(DateTime) AS MinDateTime, MAX(DateTime) AS MaxDateTime FROM Timbs;")
            If TimbsTable IsNot Nothing Then
                ' COUNT always returns one row, but MIN and MAX are null on an empty table and
                ' fall back to Now. An empty table therefore shows "0" followed by today's date
                ' twice.
                TimbsCountValueLabel.Text = String.Format("{0:N0} ({1:d} - {2:d})", IsNull(TimbsTable("Num"), 0), CDate(IsNull(TimbsTable("MinDateTime"), Now)), CDate(IsNull(TimbsTable("MaxDateTime"), Now)))
            Else
                TimbsCountValueLabel.Text = "0"
            End If

            'Utenti
            UsersCountValueLabel.Text = CInt(MainModule.DM.ExecuteScalar("SELECT COUNT(*) FROM Users;", 0)).ToString("N0")
            ' Inactive users are counted with Active = False and appended to the total only when
            ' there are some.
            Dim InactiveCount As Integer = CInt(MainModule.DM.ExecuteScalar("SELECT COUNT(*) FROM Users WHERE Active = @Active;", 0, MainModule.DM.CreateParameter("@Active", DbType.Boolean, False)))
            If InactiveCount > 0 Then
                UsersCountValueLabel.Text &= " (" & String.Format(My.Resources.Lang.OfWichInactiveFormat, InactiveCount) & ")"
            End If

            'Dimensione DB
            Dim DBFi As New FileInfo(ConfiguredDBFilename)
            DBSizeValueLabel.Text = GetByteSize(DBFi.Length)

        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorLoadingInfo)

        Finally
            MainModule.DM.CloseConnection()

        End Try
    End Sub

    Private Sub RefreshButton_Click(sender As Object, e As EventArgs) Handles RefreshButton.Click
        RefreshDefaultPanelInfo()
    End Sub

#End Region

#Region "Operazioni tecniche"

    ''' <summary>
    ''' Flips logging in memory first. RefreshTermList then sees the "-DBG" suffix disagree with
    ''' IsLogActive and rebuilds the list. The new state is written to the device's row last.
    ''' </summary>
    Private Sub AttivaDisattivaRegistrazioneDebugToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AttivaDisattivaRegistrazioneDebugToolStripMenuItem.Click
        Dim Dev As ZTerm = SelectedTerm

        'Cambio stato
        Dev.IsLogActive = Not Dev.IsLogActive

        'Refresh completo lista (tanto ci sono pochi device...)
        RefreshTermList()

        'Aggiornamento DB
        Try
            MainModule.DM.Execute("UPDATE Devices SET DebugMode = @DebugMode WHERE ID = @ID",
                                  MainModule.DM.CreateParameter("@DebugMode", DbType.Boolean, Dev.IsLogActive),
                                  MainModule.DM.CreateParameter("@ID", DbType.Int32, Dev.Info.ID))
        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorSettingDebugState)

        Finally
            MainModule.DM.CloseConnection()

        End Try
    End Sub

    ''' <summary>
    ''' Nearly every terminal action needs exactly one selected terminal. Because AndAlso
    ''' short-circuits, SingleTerm.Info is read only when one item is selected.
    ''' </summary>
    Private Sub TermsContextMenuStrip_Opening(sender As Object, e As CancelEventArgs) Handles TermsContextMenuStrip.Opening
        Dim DevCount As Integer = TermsListView.SelectedIndices.Count
        Dim OneDevSelected As Boolean = TermsListView.SelectedIndices.Count = 1
        Dim SingleTerm As ZTerm = SelectedTerm

        RemoveDeviceToolStripButton.Enabled = OneDevSelected
        ConfiguraToolStripMenuItem.Enabled = OneDevSelected
        ModificaIndirizzoIPToolStripMenuItem.Enabled = OneDevSelected AndAlso Not SingleTerm.Info.IsPush
        DetectIPAddressToolStripMenuItem.Enabled = OneDevSelected AndAlso Not SingleTerm.Info.IsPush
        RimuoviToolStripMenuItem.Enabled = OneDevSelected
        AttivaToolStripMenuItem.Enabled = OneDevSelected AndAlso SingleTerm IsNot Nothing AndAlso Not SingleTerm.Info.Active AndAlso Not SingleTerm.Info.IsPush
        DisattivaToolStripMenuItem.Enabled = OneDevSelected AndAlso SingleTerm IsNot Nothing AndAlso SingleTerm.Info.Active AndAlso Not SingleTerm.Info.IsPush
        ' The full user resend applies only to push terminals, so the item is shown or hidden
        ' rather than enabled or disabled.
        ReinviareAnagraficaCompletaToolStripMenuItem.Visible = OneDevSelected AndAlso SingleTerm IsNot Nothing AndAlso SingleTerm.Info.IsPush

        OperazioniTecnicheToolStripMenuItem.Visible = Config.ShowAdvancedControls
        OperazioniTecnicheToolStripMenuItem.Enabled = OneDevSelected
        If OneDevSelected AndAlso SingleTerm IsNot Nothing Then
            AttivaDisattivaRegistrazioneDebugToolStripMenuItem.Text = If(SingleTerm.IsLogActive, My.Resources.Lang.DebugDisable, My.Resources.Lang.DebugEnable)
            AttivaDisattivaRegistrazioneDebugToolStripMenuItem.Image = If(SingleTerm.IsLogActive, My.Resources.Checkbox_Checked16, My.Resources.Checkbox_Unchecked16)
        End If

        'Separatore finale
        LastSeparatorToolStripMenuItem.Visible = (OperazioniTecnicheToolStripMenuItem.Visible OrElse ReinviareAnagraficaCompletaToolStripMenuItem.Visible)

    End Sub

    Private Sub EmettiSuonoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EmettiSuonoToolStripMenuItem.Click
        Dim Term As ZTerm = SelectedTerm

        ' Declining returns before the Try, so no connection is opened or closed.
        If MessageBox.Show(My.Resources.Lang.AlarmPlayConfirm_Text, My.Resources.Lang.AlarmPlayConfirm_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub

        Try
            Dim Res As ConnectResult = Term.Connect(0)

            ' A failed connection becomes a ZTermConnectException. It is logged as a warning and
            ' shown to the user, apart from other errors, which go through ElabEx.
            If Res <> ConnectResult.OK Then Throw New ZTermConnectException(Term, Res)
            Term.PlaySound(13)

        Catch ex As ZTermConnectException
            AddLog(EventType.Warning, Term, "Errore connessione al terminale per riproduzione suono: " & ex.Message)
            MessageBox.Show(ex.Message, My.Resources.Lang.ErrorConnectingToDevice, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorPlayingSound)

        Finally
            Term.Disconnect(False)
        End Try
    End Sub

    Private Sub ModificaIndirizzoIPToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ModificaIndirizzoIPToolStripMenuItem.Click
        ' Reads the terminal's network settings, lets the user edit them in IPAddressChangeDialog,
        ' optionally writes them to the terminal, and then stores the new address in the Devices
        ' table.
        If Not (TermsListView.SelectedIndices.Count <> 0 AndAlso TermsListView.SelectedIndices(0) <> -1) Then Exit Sub
        Dim LVI As ListViewItem = TermsListView.SelectedItems(0)
        Dim Term As ZTerm = DirectCast(LVI.Tag, ZTerm)

        Dim DHCP As Boolean
        Dim ReadFromTerm As Boolean = False
        Dim IPAddress As IPAddress = Nothing
        Dim SubnetMask As IPAddress = Nothing
        Dim Gateway As IPAddress = Nothing
        Dim UDPPort As Integer
        Dim TCPPort As Integer

        Using oDialog As New WinForms.Dialogs.WaitDialog(Me)
            Try
                Try
                    oDialog.Title = My.Resources.Lang.CommunicationWithDevice
                    oDialog.Status = My.Resources.Lang.ConnectingToDevice
                    oDialog.Show()
                    Application.DoEvents()

                    'Initialize values
                    If Term.GetType Is GetType(ZTermUDP) Then
                        With CType(Term, ZTermUDP)
                            IPAddress = .IPAddress
                            TCPPort = .Port
                            UDPPort = TCPPort
                        End With
                    ElseIf Term.GetType Is GetType(ZTermTCP) Then
                        With CType(Term, ZTermTCP)
                            IPAddress = .IPAddress
                            UDPPort = .Port
                            TCPPort = UDPPort
                        End With
                    Else
                        'ZTermRS232/485...
                        IPAddress = Net.IPAddress.Parse(Term.Address)
                        UDPPort = ZTermUDP.StandardPort
                        TCPPort = ZTermTCP.StandardPort
                    End If

                    'Connect and read values
                    If Term.Connect(0) = ConnectResult.OK Then
                        oDialog.Status = My.Resources.Lang.ReadingParameters
                        DHCP = Term.ReadOption(ConfigKeyEnum.DHCP)
                        IPAddress = Net.IPAddress.Parse(Term.ReadConfig(ConfigKeyEnum.ip))
                        SubnetMask = Net.IPAddress.Parse(Term.ReadConfig(ConfigKeyEnum.netmask))
                        Gateway = Net.IPAddress.Parse(Term.ReadConfig(ConfigKeyEnum.gateway))
                        UDPPort = CInt(Term.ReadConfig(ConfigKeyEnum.UDPPort))
                        TCPPort = CInt(Term.ReadConfig(ConfigKeyEnum.TCPPort))

                        ReadFromTerm = True
                    End If
                    oDialog.Hide()

                Catch ex As Exception
                    oDialog.Hide()
                    MessageBox.Show(String.Format(My.Resources.Lang.DeviceNotReachableLocalIPFormat, vbCrLf, GetExceptionMessage(ex)), My.Resources.Lang.DeviceNotReachable, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try

                'Ask for values
                Using Dlg As New WinForms.ZLib.IPAddressChangeDialog(Term.StandardName, CType(DHCP, TriState), IPAddress, ReadFromTerm, SubnetMask, Gateway, UDPPort, TCPPort)
                    If Dlg.ShowDialog(Me) = DialogResult.OK Then
                        If Dlg.SelectedUpdateTerm Then

                            'Changing term parameters
                            oDialog.Title = My.Resources.Lang.CommunicationWithDevice

                            oDialog.Status = My.Resources.Lang.WritingParameters
                            oDialog.Show()
                            Application.DoEvents()
                            ' A ping is sent when moving to a new static IP, or when leaving DHCP.
                            ' A successful reply means the address is already in use, so the whole
                            ' change is aborted before anything is written.
                            If (Not IPAddress.Equals(Dlg.SelectedIPAddress) AndAlso Not Dlg.SelectedDHCP) OrElse (DHCP AndAlso Not Dlg.SelectedDHCP) Then
                                'Checking IP reachability
                                oDialog.Status = String.Format(My.Resources.Lang.PingingNewIP, Dlg.SelectedIPAddress)
                                Using Pinger As New Ping
                                    If Pinger.Send(Dlg.SelectedIPAddress, 3000).Status = IPStatus.Success Then
                                        Throw New ApplicationException(String.Format(My.Resources.Lang.PingNewIPAlreadyOccupied, Dlg.SelectedIPAddress.ToString))
                                    End If
                                End Using
                            End If
                            oDialog.Status = My.Resources.Lang.WritingParameters

                            'Changing port
                            If UDPPort <> Dlg.SelectedUDPPort Then
                                Term.WriteConfig(ConfigKeyEnum.UDPPort, Dlg.SelectedUDPPort.ToString)
                            End If
                            If TCPPort <> Dlg.SelectedTCPPort Then
                                Term.WriteConfig(ConfigKeyEnum.TCPPort, Dlg.SelectedTCPPort.ToString)
                            End If

                            'Changing DHCP off...
                            If Not Gateway.Equals(Dlg.SelectedGateway) AndAlso Not Dlg.SelectedDHCP Then
                                Term.WriteConfig(ConfigKeyEnum.gateway, Dlg.SelectedGateway.ToString)
                            End If
                            If Not SubnetMask.Equals(Dlg.SelectedSubnetMask) AndAlso Not Dlg.SelectedDHCP Then
                                Term.WriteConfig(ConfigKeyEnum.netmask, Dlg.SelectedSubnetMask.ToString)
                            End If
                            If Not IPAddress.Equals(Dlg.SelectedIPAddress) AndAlso Not Dlg.SelectedDHCP Then
                                Term.WriteConfig(ConfigKeyEnum.ip, Dlg.SelectedIPAddress.ToString)
                            End If

                            'Changing DHCP on/off
                            Try
                                ' After a communication error here, the link is closed. For a
                                ' static setup, the terminal object is pointed at the new IP and
                                ' reconnected, and a failed reconnect aborts with an error.
                                If DHCP <> Dlg.SelectedDHCP Then Term.WriteOption(ConfigKeyEnum.DHCP, Dlg.SelectedDHCP)

                            Catch ex As ZTermCommException
                                'Neutralize commerror
                                Term.Disconnect(True)
                                If Not Dlg.SelectedDHCP Then
                                    Term.SetIPAddress(Dlg.SelectedIPAddress)
                                    If Term.Connect(0) <> ConnectResult.OK Then Throw New ApplicationException(My.Resources.Lang.CouldNotConnectToTerm)
                                End If
                            End Try

                            'Waiting reconnection
                            If Not DHCP AndAlso Dlg.SelectedDHCP Then
                                'Connection error...
                                Dim ConnectionOK As Boolean = False
                                For ReconnectionAttempts As Integer = 1 To 5
                                    oDialog.Status = String.Format(My.Resources.Lang.WaitTermDHCP, ReconnectionAttempts)
                                    If Term.TryToGetUpdatedIPAddress(False) Then
                                        ConnectionOK = True
                                        Exit For
                                    End If
                                Next
                                If Not ConnectionOK Then Throw New ApplicationException(My.Resources.Lang.CouldNotConnectAfterDHCP)
                            End If

                            'Restart term if port has been changed
                            If Dlg.SelectedUDPPort <> UDPPort OrElse Dlg.SelectedTCPPort <> TCPPort Then
                                Term.RestartDevice()
                            End If

                            'Adjusting status and address...
                            oDialog.Hide()

                        End If

                        'Manually change IP, if DHCP AND automatic change have been selected then nothing to change (automatic change updates IP too)
                        If Not Dlg.SelectedDHCP OrElse Not Dlg.SelectedUpdateTerm Then
                            'Updating adress...
                            If Term.GetType Is GetType(ZTermUDP) Then
                                Term.Address = Dlg.SelectedIPAddress.ToString & If(Dlg.SelectedUDPPort <> ZTermUDP.StandardPort, ":" & Dlg.SelectedUDPPort, "")
                            ElseIf Term.GetType Is GetType(ZTermTCP) Then
                                Term.Address = Dlg.SelectedIPAddress.ToString & If(Dlg.SelectedTCPPort <> ZTermTCP.StandardPort, ":" & Dlg.SelectedTCPPort, "")
                            Else
                                Term.Address = Dlg.SelectedIPAddress.ToString
                            End If
                            'ZTerm riscrive i valori IP nel terminale...
                            MainModule.DM.Execute("UPDATE [Devices] SET URI = @URI WHERE ID = @ID", MainModule.DM.CreateParameter("@URI", DbType.String, Term.URI), MainModule.DM.CreateParameter("@ID", DbType.Int32, Term.Info.ID))
                        End If

                    End If
                End Using

            Catch ex As Exception
                ElabEx(ex, My.Resources.Lang.ErrorSettingIPAddress)

            Finally
                ' The link is closed only if still open. The item text is refreshed after this
                ' handler returns.
                If Term.Connected Then Term.Disconnect(True)
                BeginInvoke(RefreshLVIMarshaller, LVI)

            End Try
        End Using

    End Sub


#End Region

#Region "About/Help"

    Private Sub CartellinoToolStripButton_Click(sender As Object, e As EventArgs) Handles TimbEditToolStripButton.Click
        If Not TimbEditToolStripButton.Checked Then
            SetPanel(New TimbEditPanel, False)
        Else
            ClearPanel()
        End If
    End Sub

    Private Sub CartelliniToolStripButton_Click(sender As Object, e As EventArgs) Handles CartelliniToolStripButton.Click
        If Not CartelliniToolStripButton.Checked Then
            SetPanel(New CartelliniPanel, False)
        Else
            ClearPanel()
        End If
    End Sub

    Private Sub GuidaInLineaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GuidaInLineaToolStripMenuItem.Click
        Try
            If Custom.GuideFilename <> "" Then
                Dim CProcess As Process
                Dim CProcessInfo As New ProcessStartInfo() With {
                    .FileName = Custom.GuideFilename,
                    .WindowStyle = ProcessWindowStyle.Maximized,
                    .ErrorDialog = True
                }
                ' Process.Start can return Nothing even when it raised no error. That case is
                ' treated as a missing PDF reader, and the user is offered the download page.
                CProcess = Process.Start(CProcessInfo)
                If CProcess Is Nothing Then
                    If MessageBox.Show(My.Resources.Lang.AdobeReaderInstallRequest_Text, My.Resources.Lang.AdobeReaderInstallRequest_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                        Process.Start("https://get.adobe.com/it/reader/")
                    End If
                End If

            Else
                MessageBox.Show(String.Format(My.Resources.Lang.HelpFileNotFound_TextFormat, Custom.GuideFilename), My.Resources.Lang.HelpFileNotFound_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            ElabEx(ex, String.Format(My.Resources.Lang.HelpFileOpenErrorFormat, Custom.GuideFilename))

        End Try
    End Sub

    Private Sub InformazioniSuToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InformazioniSuToolStripMenuItem.Click

        Using Box As New AboutBox
            Box.SetContents(False)
            Box.ShowDialog(Me)
        End Using

    End Sub

    Private Sub HelpToolStripButton_Click(sender As Object, e As EventArgs) Handles HelpToolStripButton.Click
        ' Opens the help menu just below the Help button, at its left edge, in MainToolStrip
        ' coordinates.
        HelpContextMenuStrip.Show(MainToolStrip, New Point(HelpToolStripButton.Bounds.Left, HelpToolStripButton.Bounds.Bottom))
    End Sub

    Private Sub CompletoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CompletoToolStripMenuItem.Click
        ' The full changelog is read from the running assembly.
        Dim Info As ChangeLogInfo = ChangeLogInfo.LoadFromAssembly(System.Reflection.Assembly.GetExecutingAssembly)

        Using Dlg As New ChangeLogDialog(Info, Nothing, True)
            Dlg.ShowDialog(Me)
        End Using
    End Sub

    Private Sub SoloDallultimaVersioneToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SoloDallultimaVersioneToolStripMenuItem.Click
        ChangeLogDialog.AutoShowForce()
    End Sub


    Private Sub ControllaAggiornamentiToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ControllaAggiornamentiToolStripMenuItem.Click
        Try
            AutoUpdate.BeginCheckUpdates(True, True, False)

        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorCheckingUpdates)

        End Try
    End Sub

    Private Sub RichiediAssistenzaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RichiediAssistenzaToolStripMenuItem.Click
        Try
            ' Appending "" turns Nothing into an empty string, so Length is safe. The support URL
            ' takes precedence over the e-mail, and having neither raises an error that ElabEx
            ' shows.
            If (Custom.SupportURL & "").Length > 0 Then
                Process.Start(Custom.SupportURL)
            ElseIf (Custom.SupportEMail & "").Length > 0 Then
                Process.Start("mailto:" & Custom.SupportEMail)
            Else
                Throw New ArgumentException(My.Resources.Lang.CustomProblemPleaseReinstall)
            End If

        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorOpeningHelpdeskWebsite)

        End Try
    End Sub

#End Region

    Private Sub DrvMonitor_DriveMounted(sender As Object, e As DriveMountEventArgs) Handles DrvMonitor.DriveMounted
        Try
            ' The prompt appears only for removable drives whose root holds at least one file
            ' matching "*_attlog.dat".
            If e.Drive.DriveType = DriveType.Removable AndAlso e.Drive.RootDirectory.GetFiles("*_attlog.dat").Length > 0 Then

                If MessageBox.Show(My.Resources.Lang.USBKeyInsertedMessage_Text, My.Resources.Lang.USBKeyInsertedMessage_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                    ' The completion message is shown only when USBDownloadTimbs returns True.
                    If USBDownloadTimbs(Nothing) Then
                        MessageBox.Show(My.Resources.Lang.TimbsImported, My.Resources.Lang.CompletedOperation, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If

        Catch ex As Exception
            ElabEx(ex, "Error mounted drive")

        End Try
    End Sub

    Private Sub DrvMonitor_DriveUnmounted(sender As Object, e As DriveMountEventArgs) Handles DrvMonitor.DriveUnmounted
        'Blanks
    End Sub

    Private Sub PaginaWebAggiornamentiToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PaginaWebAggiornamentiToolStripMenuItem.Click
        Try
            Process.Start(Custom.UpdatesURL)

        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorOpeningWebPage)

        End Try
    End Sub

#Region "Workcodes"

    Private Sub WorkcodesToolStripButton_Click(sender As Object, e As EventArgs) Handles WorkcodesToolStripButton.Click
        If Not WorkcodesToolStripButton.Checked Then
            SetPanel(New WorkcodesPanel, False)
        Else
            ClearPanel()
        End If
    End Sub


#End Region

    Private Sub ReinviareAnagraficaCompletaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReinviareAnagraficaCompletaToolStripMenuItem.Click
        Dim Term As ZTerm = SelectedTerm

        Try
            'Risolve problema per cui se la lista dei terminali è cambiata, ad esempio se
            'è cambiato il campo Code per aggiornare la REGID, il sistema di aggiornamento del comando di
            'push non riconosce il terminale e non può aggiornare la propria proprietà.
            DB.LoadTerms()

            ' Appending "" guards against Nothing. The queue is a ";"-separated string, so ""
            ' becomes "SendAllUsers" and "Foo" becomes "Foo;SendAllUsers".
            Dim CurrentPushCommandString As String = Term.Info.PushCommands & ""

            ' A case-insensitive search stops the same command from being queued twice.
            If CurrentPushCommandString.IndexOf("SendAllUsers", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                'Già accodato
                MessageBox.Show(Me, My.Resources.Lang.CommandAlreadyInQueue_Text, My.Resources.Lang.CommandAlreadyInQueue_Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            Else
                'Aggiunta in coda
                If CurrentPushCommandString <> "" Then CurrentPushCommandString &= ";"
                CurrentPushCommandString &= "SendAllUsers"
                Term.Info.PushCommands = CurrentPushCommandString
                Term.Save()
            End If

        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorQueuingSendAllUsersCommand)
        End Try
    End Sub

    Private Sub USBTimbdownloadToolStripButton_Click(sender As Object, e As EventArgs) Handles USBTimbdownloadToolStripButton.Click
        Try
            Functions.USBDownloadTimbs(Nothing)

        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.USBKeyDownloadCriticalError)

        Finally
            MainModule.DM.CloseConnection()
            RefreshDefaultPanelInfo()
        End Try
    End Sub

    Private Sub AddDeviceToolStripButton_Click(sender As Object, e As EventArgs) Handles AddDeviceToolStripButton.Click

        Try
            ' Same enroll flow as after discovery: connect, check the installation ID and add.
            ' Here the user chooses the devices in the dialog, and Terms.Devices is passed to it.
            Using Dlg As New WinForms.ZLib.DevicesDialog(My.Resources.Lang.AddDeviceDialog_Title, My.Resources.Lang.AddDeviceDialog_Text, True, True, True,, Terms.Devices)
                If Dlg.ShowDialog = DialogResult.OK Then
                    For Each Term As ZTerm In Dlg.SelectedDevices
                        Try
                            ' The PinRequest handler is attached before Connect, so a terminal
                            ' asking for a PIN during connection reaches Terms.Term_PinRequest. It
                            ' is detached before the device is added.
                            AddHandler Term.PinRequest, AddressOf Terms.Term_PinRequest

                            If Term.Connect(0) <> ConnectResult.OK Then Throw New ApplicationException(My.Resources.Lang.ConnectionError)
                            If Not Functions.CheckInstallationID(Term) Then
                                If MessageBox.Show(Me, String.Format(My.Resources.Lang.DifferentInstallationID_AddTerm_Text, Term.StandardName), My.Resources.Lang.DifferentInstallationID_AddTerm_Title, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
                                    SetInstallationID(Term)
                                Else
                                    Continue For
                                End If
                            End If

                            RemoveHandler Term.PinRequest, AddressOf Terms.Term_PinRequest

                            'Add
                            Terms.AddDevice(Term, True, True)

                        Finally
                            Term.Disconnect(False)

                        End Try
                    Next Term
                End If
            End Using

        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorAddingDevices)

        End Try

    End Sub

    Private Sub RemoveDeviceToolStripButton_Click(sender As Object, e As EventArgs) Handles RemoveDeviceToolStripButton.Click
        If Not (TermsListView.SelectedIndices.Count <> 0 AndAlso TermsListView.SelectedIndices(0) <> -1) Then Exit Sub
        Dim Term As ZTerm = DirectCast(TermsListView.SelectedItems(0).Tag, ZTerm)
        Dim TimbCount As Integer = 0
        Dim HasTimbs As Boolean = False
        Dim TermID As Integer = Term.Info.ID

        Try
            ' Suppresses panel changes from selection events while the list changes. The Finally
            ' resets Loading before it refreshes the list and clears the panel.
            Loading = True
            ' The count and the removal share one transaction. It is committed only after
            ' RemoveDevice; an error rolls it back.
            MainModule.DM.CreateTransaction()

            'Numero timbrature
            TimbCount = CInt(MainModule.DM.ExecuteScalar("SELECT COUNT(*) FROM Timbs WHERE Device = @Device;", 0, MainModule.DM.CreateParameter("@Device", DbType.Int32, Term.Info.ID)))
            HasTimbs = TimbCount > 0

            'Message (per terminali push)
            If Term.Info.IsPush Then
                ' Any Exit Sub below still runs the Finally, so a declined confirmation also
                ' closes the connection, refreshes the list and clears the panel.
                If MessageBox.Show(Me, My.Resources.Lang.PushDeviceRemoveConfirm_Text, My.Resources.Lang.PushDeviceRemoveConfirm_Title, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) <> DialogResult.OK Then Exit Sub
            End If

            'Rimozione terminale con timbrature: message file attenzione, rimuove solo correlazione nella tabella della timb: l'utente può ricollegare e sono salve
            If HasTimbs Then
                If MessageBox.Show(String.Format(My.Resources.Lang.TermHasTimbsWarning1_TextFormat, TimbCount, Term.StandardName), My.Resources.Lang.TermHasTimbsWarning1_Title, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) <> DialogResult.OK Then Exit Sub
                If MessageBox.Show(String.Format(My.Resources.Lang.TermHasTimbsWarning2_TextFormat, TimbCount, Term.StandardName), My.Resources.Lang.TermHasTimbsWarning2_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Exit Sub
                AddLog(EventType.Warning, Term, String.Format("Saranno disassociate {0:N0} timbrature ricevute dal terminale in quanto l'utente ha risposto affermativamente a due dialog box di conferma.", TimbCount))

                'Do not remove from db...
            Else
                If MessageBox.Show(String.Format(My.Resources.Lang.RemoveDeviceConfirm_TextFormat, Term.StandardName), My.Resources.Lang.RemoveDeviceConfirm_Title, MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.OK Then Exit Sub
            End If

            'Rimozione terminali
            Terms.RemoveDevice(Term)

            MainModule.DM.CommitTransaction()

        Catch ex As Exception
            MainModule.DM.RollBackTransaction()
            ElabEx(ex, String.Format(My.Resources.Lang.ErrorRemovingDeviceFormat, If(Term Is Nothing, "NULL", Term.StandardName)))

        Finally
            MainModule.DM.CloseConnection()
            Loading = False
            RefreshTermList()
            MainModule.MainFrm.ClearPanel()

        End Try
    End Sub

    ''' <summary>
    ''' The tick does nothing until the splash screen stage is over. It then disables the timer so
    ''' OnAfterLoad runs once.
    ''' </summary>
    Private Sub AfterLoadTimer_Tick(sender As Object, e As EventArgs) Handles AfterLoadTimer.Tick
        Try
            If LoadingState = LoadingStateEnum.SplashScreen Then
                'Lo splash screen è ancora attivo...
                Exit Sub
            End If

            AfterLoadTimer.Enabled = False

            LoadingState = LoadingStateEnum.TimerLoad
            OnAfterLoad()

        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorPostSplashScreenLoading)

        Finally
            ' Exit Sub inside the Try still reaches here, which is why SplashScreen is excluded.
            ' Every other path ends in Running, even when OnAfterLoad failed.
            If LoadingState <> LoadingStateEnum.SplashScreen Then LoadingState = LoadingStateEnum.Running

        End Try

    End Sub

    ''' <summary>
    ''' Runs after the splash screen. It shows the changelog after an update, handles a pending
    ''' discovery result, and starts the update check at startup. Each step requires the UI to be
    ''' shown and AutoClose to be off.
    ''' </summary>
    Public Sub OnAfterLoad()
        Try
            'Show "what's news" dialog, if new update has been installed
            If Not MainModule.FirstExec AndAlso MainModule.StartParams.ShowUI AndAlso Not MainModule.StartParams.AutoClose Then
                ChangeLogDialog.AutoShow()
            End If

            'ZTerm discover and add to devices
            'Si verifica solo se il processo di scoperta è terminato MA ANCORA NON SIAMO IN UNA CONDIZIONE DI CARICAMENTO TERMINATO
            If PELLERIADiscoveringProcessPending Then
                ' The flag is cleared before processing. OnAfterLoad is reached both from the
                ' timer and from PELLERIA_DiscoveringEnd, and the device dialog must appear only once.
                PELLERIADiscoveringProcessPending = False
                ' When these conditions fail, the pending result is dropped: the flag is already
                ' cleared and nothing is processed.
                If Config.AutoDetectAtStart AndAlso MainModule.StartParams.ShowUI AndAlso Not MainModule.StartParams.AutoClose Then
                    'Auto add only if auto detect
                    PELLERIADiscoveringEndProcess()
                End If
            End If

            'Aggiornamenti
            If Config.CheckUpdatesAtStartup AndAlso Custom.EnableAutoupdate AndAlso MainModule.StartParams.ShowUI AndAlso Not MainModule.StartParams.AutoClose Then
                ' Only the ForceUpdate start parameter reaches this automatic check; the manual
                ' menu passes fixed values instead.
                AutoUpdate.BeginCheckUpdates(False, False, MainModule.StartParams.ForceUpdate)
            End If

        Catch ex As Exception
            ElabEx(ex, "Errore elaborazione post loading")

        End Try
    End Sub

    Public Sub OnAfterLoadLastStep()
        'Nessun codice
    End Sub

    Private Sub DetectIPAddressToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DetectIPAddressToolStripMenuItem.Click
        ' Tries up to three lookups for the terminal's current IP, advancing the progress bar
        ' after each failure and jumping it to the end on success. The WaitDialog is created
        ' without Using and is disposed in Finally.
        Dim LVI As ListViewItem = TermsListView.SelectedItems(0)
        Dim Term As ZTerm = DirectCast(LVI.Tag, ZTerm)
        Dim TermFound As Boolean = False
        Dim oDialog As New WinForms.Dialogs.WaitDialog(Me)
        Dim DevName As String = Term.StandardName

        Try
            'Initialize values
            oDialog.Show()
            oDialog.ProgressMax = 3

            For SearchAttemps As Integer = 1 To 3
                oDialog.Status = String.Format(My.Resources.Lang.DetectingNewIP, SearchAttemps)
                If Term.TryToGetUpdatedIPAddress(True) Then
                    TermFound = True
                    oDialog.ProgressEnd()
                    Exit For
                Else
                    oDialog.ProgressIncrease()
                End If
            Next

            If TermFound Then
                ' DevName is taken before the search, so the message names the terminal as it was
                ' listed before its address changed.
                MessageBox.Show(Me, String.Format(My.Resources.Lang.NewIPDetected, Term.GetIPAddress.ToString, DevName), My.Resources.Lang.CompletedOperation, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show(Me, My.Resources.Lang.CouldNotDetectNewIP, My.Resources.Lang.ErrorExecuting, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        Catch ex As Exception
            ElabEx(ex, String.Format(My.Resources.Lang.ErrorDetectingNewIP, Term.StandardName))

        Finally
            oDialog.Dispose()
            BeginInvoke(RefreshLVIMarshaller, LVI)

        End Try
    End Sub

    Public Sub ApplyConfig()
        ' The punches and work code buttons show at the PWZCOM level, or at any level when
        ' advanced controls are enabled. MainForm_Load calls this after it builds the terminal
        ' list.
        TimbsToolStripButton.Visible = (Custom.FunctionalityLevel = FunctionalityLevelEnum.PWZCOM OrElse Config.ShowAdvancedControls)
        WorkcodesToolStripButton.Visible = (Custom.FunctionalityLevel = FunctionalityLevelEnum.PWZCOM OrElse Config.ShowAdvancedControls)
    End Sub

    Private Sub ArgomentiDellaRigaDiComandoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ArgomentiDellaRigaDiComandoToolStripMenuItem.Click
        Using Dlg As New ArgumentsDialog
            Dlg.ShowDialog()
        End Using
    End Sub

    Private Sub CancellaIDInstallazioneToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CancellaIDInstallazioneToolStripMenuItem.Click
        Dim Term As ZTerm = SelectedTerm

        ' Declining returns before the Try, so no connection is opened.
        If MessageBox.Show(Me, My.Resources.Lang.DeleteInstallationID_Text, My.Resources.Lang.DeleteInstallationID_Title, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) <> DialogResult.OK Then Exit Sub

        Try
            Dim Res As ConnectResult = Term.Connect(0)

            ' A failed connection becomes a ZTermConnectException, which is logged and shown. The
            ' terminal is disconnected in Finally whatever the outcome.
            If Res <> ConnectResult.OK Then Throw New ZTermConnectException(Term, Res)
            DeleteInstallationID(Term)
            MessageBox.Show(Me, My.Resources.Lang.CompletedOperation, My.Resources.Lang.CompletedOperation, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As ZTermConnectException
            AddLog(EventType.Warning, Term, "Errore cancellazione ID installazione")
            MessageBox.Show(ex.Message, My.Resources.Lang.ErrorConnectingToDevice, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        Catch ex As Exception
            ElabEx(ex, My.Resources.Lang.ErrorPlayingSound)

        Finally
            Term.Disconnect(False)
        End Try
    End Sub

    Private Sub RichiediTeleassistenzaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RichiediTeleassistenzaToolStripMenuItem.Click
        Try
            Assist.Run()

        Catch ex As Exception
            ElabEx(ex, "Errore richiesta teleassistenza")

        End Try
    End Sub

    Private Sub HelpContextMenuStrip_Opening(sender As Object, e As CancelEventArgs) Handles HelpContextMenuStrip.Opening
        ' Re-evaluated each time the help menu opens, so the item follows Custom.EnableAssist.
        RichiediTeleassistenzaToolStripMenuItem.Enabled = Custom.EnableAssist
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' A panel that refuses to close also cancels closing the form, so FormClosed and the
        ' monitor disposal do not run.
        If Not ClosePanel() Then
            e.Cancel = True
        End If
    End Sub

End Class
