' Stores a form's window placement and the layout of some child controls under the current user's
' registry key. It restores them when the form loads and writes them back when it closes. OnLoad
' calls LoadInfo once. LoadInfo reads position, size and state from the key named by BaseRegKey,
' moves the form back onto a screen if needed, then walks the control tree using a "Controls"
' subkey. OnClosed calls SaveInfo, which rewrites the same values and rebuilds that subkey.
' ProcessControl decides what each control contributes, and the events let derived forms keep
' extra values in the same key.
Imports Microsoft.Win32
Imports System.Reflection
Imports System.ComponentModel

Public Class PersistentForm

#Region " Form data persistence properties "

    ''' <summary>
    ''' Relative path under HKEY_CURRENT_USER; empty or Nothing makes BaseRegKey build the default
    ''' path on its next read.
    ''' </summary>
    Protected pRegKey As String
    ''' <summary>
    ''' Switches read by LoadInfo, SaveInfo and ProcessControl; all start enabled, so a derived form
    ''' opts out rather than in.
    ''' </summary>
    Protected pSaveLocation As Boolean = True
    Protected pSaveSize As Boolean = True
    Protected pSaveSplitters As Boolean = True
    Protected pSaveListViews As Boolean = True
    Protected pSaveToolStrips As Boolean = True
    Protected pSaveDataGridView As Boolean = True

    <Browsable(True), DefaultValue("True"), Category("Persistence"), Description("Specifica se salvare la posizione e lo stato della finestra")> _
    Public Property SaveLocation() As Boolean
        Get
            Return pSaveLocation
        End Get
        Set(ByVal Value As Boolean)
            pSaveLocation = Value
        End Set
    End Property

    <Browsable(True), DefaultValue("True"), Category("Persistence"), Description("Specifica se salvare la dimensione della finestra")> _
    Public Property SaveSize() As Boolean
        Get
            Return pSaveSize
        End Get
        Set(ByVal Value As Boolean)
            pSaveSize = Value
        End Set
    End Property

    <Browsable(True), DefaultValue("True"), Category("Persistence"), Description("Specifica se salvare la larghezza delle colonne delle DataGridView")> _
    Public Property SaveDataGridView() As Boolean
        Get
            Return pSaveDataGridView
        End Get
        Set(ByVal Value As Boolean)
            pSaveDataGridView = Value
        End Set
    End Property

    <Browsable(True), DefaultValue("True"), Category("Persistence"), Description("Specifica se salvare la posizione degli splitters")> _
    Public Property SaveSplitters() As Boolean
        Get
            Return pSaveSplitters
        End Get
        Set(ByVal Value As Boolean)
            pSaveSplitters = Value
        End Set
    End Property

    <Browsable(True), DefaultValue("True"), Category("Persistence"), Description("Specifica se salvare la posizione delle ToolStrips")> _
    Public Property SaveToolStrips() As Boolean
        Get
            Return pSaveToolStrips
        End Get
        Set(ByVal Value As Boolean)
            pSaveToolStrips = Value
        End Set
    End Property

    <Browsable(True), DefaultValue("True"), Category("Persistence"), Description("Specifica se salvare la larghezza delle colonne delle listview")> _
    Public Property SaveListviews() As Boolean
        Get
            Return pSaveListViews
        End Get
        Set(ByVal Value As Boolean)
            pSaveListViews = Value
        End Set
    End Property

    <Browsable(False)> _
    Public ReadOnly Property SaveSomeControls() As Boolean
        Get
            ' When false, LoadInfo skips the "Controls" subkey and SaveInfo deletes it.
            Return pSaveListViews OrElse pSaveSplitters OrElse pSaveToolStrips OrElse pSaveDataGridView
        End Get
    End Property

    Public Property BaseRegKey() As String
        Get
            ' In the designer no path is built; LoadInfo and SaveInfo also return early there.
            If Me.DesignMode Then
                Return Nothing
            End If
            ' Built on first read and cached, so it uses the form's Name at that moment; entry
            ' assembly "App" and form "frmMain" give "Software\App\frmMainInfo".
            If pRegKey Is Nothing OrElse pRegKey = "" Then
                pRegKey = "Software\" & Assembly.GetEntryAssembly.GetName.Name & "\" & Me.Name & "Info"
                Return pRegKey
            Else
                Return pRegKey
            End If
        End Get
        Set(ByVal Value As String)
            ' One leading and one trailing backslash are trimmed so the path is relative to
            ' Registry.CurrentUser: "\App\Layout\" becomes "App\Layout". Nothing becomes "", so
            ' the getter falls back to the default.
            If Value Is Nothing Then Value = ""
            If Value.StartsWith("\") Then Value = Value.Substring(1)
            If Value.EndsWith("\") Then Value = Value.Substring(0, Value.Length - 1)
            pRegKey = Value
        End Set
    End Property

#End Region

#Region " Control processing type definitions"

    ''' <summary>
    ''' LoadInfoRecursive and SaveInfoRecursive branch on this value; DontProcess means no values
    ''' are read or written for that control.
    ''' </summary>
    Protected Enum ProcessObjectType
        DontProcess = 0
        ListView = 1
        Splitter = 2
        ToolStrip = 3
        DataGridView = 4
    End Enum


    <Browsable(False)> _
    Protected ReadOnly Property ProcessControl(ByVal Ctrl As System.Windows.Forms.Control) As ProcessObjectType
        Get
            ' With inherit False, only an attribute declared directly on the control's own class
            ' counts. Children of an excluded control are still visited by the recursive walkers.
            If CType(Ctrl.GetType.GetCustomAttributes(GetType(PersistentFormDontProcess), False), PersistentFormDontProcess()).Length = 0 Then
                ' Types are compared exactly, so a class derived from ListView or DataGridView
                ' falls to DontProcess unless its type name is one of the two listed.
                If Ctrl.GetType Is GetType(ListView) OrElse Ctrl.GetType.Name = "AlbumContents" OrElse Ctrl.GetType.Name = "NonFlickeringListView" Then
                    ' Exit Property returns the enum default 0, DontProcess, so a disabled flag
                    ' treats the control like an unknown type.
                    If Not pSaveListViews Then Exit Property
                    Return ProcessObjectType.ListView
                ElseIf Ctrl.GetType Is GetType(Splitter) OrElse Ctrl.GetType Is GetType(SplitContainer) Then
                    If Not pSaveSplitters Then Exit Property
                    Return ProcessObjectType.Splitter
                ElseIf Ctrl.GetType Is GetType(ToolStrip) Then
                    If Not Me.SaveToolStrips Then Exit Property
                    Return ProcessObjectType.ToolStrip
                ElseIf Ctrl.GetType Is GetType(DataGridView) Then
                    If Not Me.SaveDataGridView Then Exit Property
                    Return ProcessObjectType.DataGridView

                End If
                Return ProcessObjectType.DontProcess
            Else
                Return ProcessObjectType.DontProcess
            End If
        End Get
    End Property

#End Region

#Region " Form data persistence methods "

    ''' <summary>
    ''' Handlers get the form's open base key. LoadInfo closes that key right after this event
    ''' returns, so handlers must not keep it.
    ''' </summary>
    Event SavePersistentData(ByVal sender As Object, ByVal e As PersistentDataEventArgs)
    Event LoadPersistentData(ByVal sender As Object, ByVal e As PersistentDataEventArgs)

    Event BeforeSavePersistentData(ByVal sender As Object, ByVal e As EventArgs)
    Event BeforeLoadPersistentData(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Walks all descendants depth-first, reading values named after the control's Name. For
    ''' example, column 2 of a ListView named lvFiles reads "lvFiles.Column(2).Width". Only Name is
    ''' used, not the container path, so same-named controls share values. A missing value keeps the
    ''' current setting.
    ''' </summary>
    Private Sub LoadInfoRecursive(ByRef C As Control, ByRef RegKey As RegistryKey)
        Dim ctrl As Control
        Dim SplitDistance As Integer
        For Each ctrl In C.Controls
            Select Case ProcessControl(ctrl)
                Case ProcessObjectType.ListView
                    For Each col As ColumnHeader In CType(ctrl, ListView).Columns
                        col.Width = RegKey.GetValue(ctrl.Name & ".Column(" & col.Index & ")" & ".Width", col.Width)
                    Next
                Case ProcessObjectType.Splitter
                    If ctrl.GetType Is GetType(Splitter) Then
                        With CType(ctrl, Splitter)
                            ' -1 marks a missing value, so the designed position stays.
                            SplitDistance = RegKey.GetValue(ctrl.Name & ".SplitPosition", -1)
                            If SplitDistance > -1 Then .SplitPosition = SplitDistance
                        End With
                    ElseIf ctrl.GetType Is GetType(SplitContainer) Then
                        With CType(ctrl, SplitContainer)
                            SplitDistance = RegKey.GetValue(ctrl.Name & ".SplitterDistance", -1)
                            If SplitDistance > -1 Then .SetSplitterSafePosition(SplitDistance)
                            .Panel1Collapsed = RegKey.GetValue(ctrl.Name & ".Panel1Collapsed", False)
                            .Panel2Collapsed = RegKey.GetValue(ctrl.Name & ".Panel2Collapsed", False)
                        End With
                    End If
                Case ProcessObjectType.DataGridView
                    With CType(ctrl, DataGridView)
                        For Each col As DataGridViewColumn In .Columns
                            col.Width = RegKey.GetValue(ctrl.Name & ".Column(" & col.Index & ")" & ".Width", col.Width)
                        Next
                    End With
            End Select
            ' Recursion runs for every control, processed or not, so nested panels and containers
            ' are searched too.
            LoadInfoRecursive(ctrl, RegKey)
        Next
    End Sub

    ''' <summary>
    ''' A screen counts when at least 20 pixels of the form overlap its working area horizontally,
    ''' and the top edge lies inside it (up to 10 pixels above is allowed). Example: with an area
    ''' 1920 wide starting at 0, Left 1910 fails Left &lt; 1900.
    ''' </summary>
    Private Function IsOutsideScreens() As Boolean
        For Each scr As Screen In Screen.AllScreens
            Dim rect As Rectangle = scr.WorkingArea
            If Me.Left < rect.Right - 20 AndAlso Me.Right > rect.Left + 20 AndAlso Me.Top < rect.Bottom - 20 AndAlso Me.Top > rect.Top - 10 Then Return False   ' The form is at least 20 pixels visible
        Next
        Return True
    End Function

    ''' <summary>
    ''' Exceptions reach OnLoad; the Finally still closes the key and resumes layout.
    ''' </summary>
    Private Sub LoadInfo(ByVal BaseRegKey As String)
        If Me.DesignMode Then Exit Sub
        Dim RegKey As RegistryKey = Nothing

        Try
            Me.SuspendLayout()
            RaiseEvent BeforeLoadPersistentData(Me, New EventArgs)
            ' Opened writable so LoadPersistentData handlers may write. On first run the key is
            ' missing and nothing, not even the off-screen check, is applied.
            RegKey = Registry.CurrentUser.OpenSubKey(BaseRegKey, True)
            If RegKey IsNot Nothing Then
                'if it was found, read the data

                If pSaveLocation Then
                    Me.Top = CInt(RegKey.GetValue("Top", Me.Top))
                    Me.Left = CInt(RegKey.GetValue("Left", Me.Left))
                End If

                If pSaveSize Then
                    ' Registry value names are case-insensitive, so "Windowstate" finds the
                    ' "WindowState" written by SaveInfo. The stored value is parsed back into a
                    ' FormWindowState before Width and Height are set.
                    Me.WindowState = CInt([Enum].Parse(GetType(FormWindowState), RegKey.GetValue("Windowstate", Me.WindowState)))
                    Me.Width = CInt(RegKey.GetValue("Width", Me.Width))
                    Me.Height = CInt(RegKey.GetValue("Height", Me.Height))
                End If

                ' The form is shrunk to the primary working area and centred. With an area of
                ' 1920x1040 at (0,0) and a form of 800x600, Top = (1040-600)\2 = 220 and Left =
                ' (1920-800)\2 = 560.
                If IsOutsideScreens() Then
                    Dim r As Rectangle = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea
                    If Me.Width > r.Width Then Me.Width = r.Width
                    If Me.Height > r.Height Then Me.Height = r.Height
                    Me.Top = (r.Height - Me.Height) \ 2 + r.Top
                    Me.Left = (r.Width - Me.Width) \ 2 + r.Left
                End If


                RaiseEvent LoadPersistentData(Me, New PersistentDataEventArgs(RegKey))
                Application.DoEvents()
                If SaveSomeControls Then
                    ' The base key is closed once the read-only subkey is open. RegKey now refers
                    ' to the subkey, so the Finally closes it, or nothing if it is missing.
                    Dim BaseKey As RegistryKey = RegKey
                    RegKey = RegKey.OpenSubKey("Controls", False)
                    BaseKey.Close()
                    If RegKey IsNot Nothing Then
                        LoadInfoRecursive(Me, RegKey)
                    End If
                End If
            End If
        Finally
            If RegKey IsNot Nothing Then RegKey.Close()
            Me.ResumeLayout()
        End Try
    End Sub

    Private Sub LoadInfo()
        LoadInfo(BaseRegKey)
    End Sub

    ''' <summary>
    ''' Writes the same value names that LoadInfoRecursive reads. The "Controls" subkey was deleted
    ''' beforehand, so only controls present now leave values.
    ''' </summary>
    Private Sub SaveInfoRecursive(ByRef C As Control, ByRef RegKey As RegistryKey)
        Dim ctrl As Control
        For Each ctrl In C.Controls
            Select Case ProcessControl(ctrl)
                Case ProcessObjectType.ListView
                    For Each col As ColumnHeader In CType(ctrl, ListView).Columns
                        RegKey.SetValue(ctrl.Name & ".Column(" & col.Index & ")" & ".Width", col.Width)
                    Next
                Case ProcessObjectType.Splitter
                    If ctrl.GetType Is GetType(Splitter) Then
                        With CType(ctrl, Splitter)
                            RegKey.SetValue(ctrl.Name & ".SplitPosition", .SplitPosition)
                        End With
                    ElseIf ctrl.GetType Is GetType(SplitContainer) Then
                        With CType(ctrl, SplitContainer)
                            ' Stored only while both panels show; otherwise the value is deleted,
                            ' and loading sees -1 and keeps the designed distance.
                            If .Panel1Collapsed = False AndAlso .Panel2Collapsed = False Then
                                RegKey.SetValue(ctrl.Name & ".SplitterDistance", .GetSplitterSafePosition)
                            Else
                                RegKey.DeleteValue(ctrl.Name & ".SplitterDistance", False)
                            End If
                            RegKey.SetValue(ctrl.Name & ".Panel1Collapsed", .Panel1Collapsed)
                            RegKey.SetValue(ctrl.Name & ".Panel2Collapsed", .Panel2Collapsed)
                        End With
                    End If
                Case ProcessObjectType.DataGridView
                    With CType(ctrl, DataGridView)
                        For Each col As DataGridViewColumn In .Columns
                            RegKey.SetValue(ctrl.Name & ".Column(" & col.Index & ")" & ".Width", col.Width)
                        Next
                    End With

            End Select
            SaveInfoRecursive(ctrl, RegKey)
        Next
    End Sub

    ''' <summary>
    ''' Set in SaveInfo's Finally, even if saving threw, so one instance writes at most once.
    ''' </summary>
    Protected PersistentInfoSaved As Boolean = False

    Private Sub SaveInfo(ByVal BaseRegKey As String, ByVal SaveControlsLayout As Boolean, ByVal SaveWindowState As Boolean, ByVal SaveWindowPosition As Boolean)
        Dim RegKey As RegistryKey
        ' Nothing is written in the designer, when Handle is 0, or after a save has already run.
        If Me.DesignMode OrElse Me.Handle = 0 Then Exit Sub
        If PersistentInfoSaved Then Exit Sub
        RegKey = Registry.CurrentUser.CreateSubKey(BaseRegKey)

        Try
            RaiseEvent BeforeSavePersistentData(Me, New EventArgs)

            ' Clears old control values so entries for removed controls or columns don't linger.
            RegKey.DeleteSubKey("Controls", False)

            ' A disabled setting is deleted, not just skipped, so the next load keeps the
            ' designer's value instead of a stale one.
            If pSaveLocation And SaveWindowPosition Then
                RegKey.SetValue("Left", Me.Left)
                RegKey.SetValue("Top", Me.Top)
            Else
                RegKey.DeleteValue("Left", False)
                RegKey.DeleteValue("Top", False)
            End If

            If pSaveSize Then
                ' While maximized or minimized, RestoreBounds holds the normal size, which is what
                ' gets stored.
                Dim SavedBounds As Rectangle = If(Me.WindowState = FormWindowState.Normal, Me.Bounds, Me.RestoreBounds)
                RegKey.SetValue("Width", SavedBounds.Width)
                RegKey.SetValue("Height", SavedBounds.Height)
                If SaveWindowState Then
                    ' Minimized is stored as Normal so the form never reopens minimized.
                    RegKey.SetValue("WindowState", If(Me.WindowState = FormWindowState.Minimized, FormWindowState.Normal, Me.WindowState))
                Else
                    RegKey.DeleteValue("WindowState", False)
                End If
            Else
                RegKey.DeleteValue("Width", False)
                RegKey.DeleteValue("Height", False)
                RegKey.DeleteValue("WindowState", False)
            End If

            ' Handlers get the base key before it is swapped for the "Controls" subkey and closed.
            RaiseEvent SavePersistentData(Me, New PersistentDataEventArgs(RegKey))
            If SaveControlsLayout AndAlso SaveSomeControls Then
                Dim BaseKey As RegistryKey = RegKey
                ' As in LoadInfo, RegKey now refers to the subkey, which the Finally closes.
                RegKey = RegKey.CreateSubKey("Controls")
                BaseKey.Close()
                SaveInfoRecursive(Me, RegKey)
            Else
                RegKey.DeleteSubKey("Controls", False)
            End If
            RegKey.Flush()
        Finally
            PersistentInfoSaved = True
            RegKey.Close()
        End Try
    End Sub

    Private Sub SaveInfo(ByVal BaseRegKey As String, ByVal SaveControlsLayout As Boolean, ByVal SaveWindowState As Boolean)
        ' The shorter overloads pass True for every omitted flag; the parameterless one uses
        ' BaseRegKey.
        SaveInfo(BaseRegKey, SaveControlsLayout, SaveWindowState, True)
    End Sub

    Private Sub SaveInfo(ByVal BaseRegKey As String, ByVal SaveControlsLayout As Boolean)
        SaveInfo(BaseRegKey, SaveControlsLayout, True, True)
    End Sub

    Private Sub SaveInfo(ByVal BaseRegKey As String)
        SaveInfo(BaseRegKey, True, True, True)
    End Sub

    Private Sub SaveInfo()
        SaveInfo(Me.BaseRegKey, True, True, True)
    End Sub

#End Region

#Region " Form derived methods "


    Private AlreadyLoaded As Boolean = False

    ''' <summary>
    ''' The base OnLoad runs first, so Load handlers see the designed layout before saved values
    ''' replace it. AlreadyLoaded stops a second call from reapplying them.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        If Me.DesignMode Then Exit Sub
        If AlreadyLoaded Then Exit Sub

        LoadInfo()

        AlreadyLoaded = True

    End Sub

    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        If Me.DesignMode Then Exit Sub
        ' Saving precedes MyBase.OnClosed, so Closed handlers run after the registry is written.
        If Not PersistentInfoSaved Then SaveInfo()

        MyBase.OnClosed(e)
    End Sub

#End Region

End Class

''' <summary>
''' Carries the form's open key to the two persistence events; it is valid only while the event
''' runs. Only this assembly can construct it.
''' </summary>
Public Class PersistentDataEventArgs
    Inherits EventArgs
    Public BaseRegKey As RegistryKey
    Friend Sub New(ByRef RegKey As RegistryKey)
        BaseRegKey = RegKey
    End Sub
End Class

''' <summary>
''' ProcessControl looks for this on a control's class; marking a class excludes every control of
''' that type from layout saving and loading.
''' </summary>
<AttributeUsage(AttributeTargets.Class Or AttributeTargets.Field)> _
Public Class PersistentFormDontProcess
    Inherits Attribute

End Class
