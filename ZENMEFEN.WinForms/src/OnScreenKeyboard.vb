' Picks one on-screen keyboard per process and exposes it through shared Show, Hide, Toggle and
' visibility members, which call Init lazily and then hand off to the chosen instance's overrides.
' Init tries the touch keyboard and a floating keyboard in an order set by the preference, and it
' catches constructor exceptions, so an unavailable keyboard just leaves the shared Keyboard
' empty. TabTipKeyboard launches the TabTip executable when no such process is running and toggles
' it through a COM interface. It judges visibility from window styles, DWM cloaking and a fallback
' search for the text input window.
Imports System.Runtime.InteropServices

Public MustInherit Class OnScreenKeyboard
    Protected Filepath As String = Nothing
    ''' <summary>
    ''' Set once Init has run, so later calls reuse the cached choice unless Force is passed.
    ''' </summary>
    Shared Inited As Boolean = False
    Shared IsTabTip As Boolean = False
    ''' <summary>
    ''' Once set by Disable, every shared entry point returns early and Init reports False; nothing
    ''' in this class clears it.
    ''' </summary>
    Shared Disabled As Boolean = False

    Public MustOverride Sub OnShow(Control As Control)
    Public MustOverride Sub OnHide()
    Public MustOverride Sub OnToggle(Control As Control)
    Public MustOverride Property OnVisible As Boolean

    ''' <summary>
    ''' The single shared instance chosen by Init, or Nothing when no keyboard could be created.
    ''' </summary>
    Public Shared Keyboard As OnScreenKeyboard = Nothing

    Public Sub Show()
        OnShow(Nothing)
    End Sub

    Public Sub Show(Control As Control)
        OnShow(Control)
    End Sub

    Public Sub Hide()
        OnHide()
    End Sub

    Public Sub Toggle()
        OnToggle(Nothing)
    End Sub

    Public Sub Toggle(Control As Control)
        OnToggle(Control)
    End Sub

    Public Property Visible As Boolean
        Get
            Return OnVisible
        End Get
        Set(value As Boolean)
            OnVisible = value
        End Set
    End Property

    Public Shared Sub Disable()
        Disabled = True
    End Sub

    ''' <summary>
    ''' Returns whether a keyboard is available. For example, PreferOSK skips the first block, tries
    ''' the floating keyboard, and only falls back to TabTip if that fails. TabTipOrNothing tries
    ''' only TabTip, and OSKOrNothing tries only the floating keyboard.
    ''' </summary>
    Public Shared Function Init(Optional Preference As OnScreenKeyboardPreferenceEnum = OnScreenKeyboardPreferenceEnum.Automatic,
                                Optional Force As Boolean = False) As Boolean

        If Disabled Then Return False

        ' A repeated call without Force keeps the earlier choice, including an earlier failure.
        If Inited AndAlso Not Force Then Return (Keyboard IsNot Nothing)

        Keyboard = Nothing
        If (Preference = OnScreenKeyboardPreferenceEnum.Automatic) OrElse
            (Preference = OnScreenKeyboardPreferenceEnum.PreferTabTip) OrElse
            (Preference = OnScreenKeyboardPreferenceEnum.TabTipOrNothing) Then

            Try
                Keyboard = New TabTipKeyboard()
                IsTabTip = True

            Catch ex As Exception
                Keyboard = Nothing
            End Try
        End If

        ' Reached only when the TabTip attempt was skipped or its constructor threw.
        If Keyboard Is Nothing Then
            If (Preference = OnScreenKeyboardPreferenceEnum.PreferTabTip) OrElse
                (Preference = OnScreenKeyboardPreferenceEnum.PreferOSK) OrElse
                (Preference = OnScreenKeyboardPreferenceEnum.OSKOrNothing) OrElse
                (Preference = OnScreenKeyboardPreferenceEnum.Automatic) Then

                Try
                    Keyboard = New FloatingOnScreenKeyboard()
                    IsTabTip = False
                Catch ex As Exception
                    Keyboard = Nothing
                End Try
            End If
        End If

        If (Keyboard Is Nothing) AndAlso (Preference = OnScreenKeyboardPreferenceEnum.PreferOSK) Then
            Try
                Keyboard = New TabTipKeyboard()
                IsTabTip = True
            Catch ex As Exception
                Keyboard = Nothing
            End Try
        End If

        ' Marked even when nothing was created, so a failed choice is not retried without Force.
        Inited = True

        Return (Keyboard IsNot Nothing)

    End Function

    ''' <summary>
    ''' Like the other shared members, this triggers Init with the Automatic preference on first use
    ''' if Init was not called earlier.
    ''' </summary>
    Public Shared Sub ShowKeyboard(Optional Control As Control = Nothing)
        If Disabled Then Return
        Init()
        If Keyboard IsNot Nothing Then
            Keyboard.OnShow(Control)
        End If
    End Sub

    Public Shared Sub HideKeyboard()
        If Disabled Then Return
        Init()
        If Keyboard IsNot Nothing Then
            Keyboard.OnHide()
        End If
    End Sub

    Public Shared Sub ToggleKeyboard(Optional Control As Control = Nothing)
        If Disabled Then Return
        Init()
        If Keyboard IsNot Nothing Then
            Keyboard.OnToggle(Control)
        End If
    End Sub


    Public Shared Property IsKeyboardVisible As Boolean
        Get
            If Disabled Then Return False
            Init()
            If Keyboard Is Nothing Then
                Return False
            Else
                Return Keyboard.OnVisible
            End If
        End Get
        Set(value As Boolean)
            If Disabled Then Return
            Init()
            If Keyboard IsNot Nothing Then
                Keyboard.OnVisible = value
            End If
        End Set
    End Property

End Class

#Region "TabTip"
''' <summary>
''' Win8+ Touch keyboard
''' </summary>
Partial Public Class TabTipKeyboard
    Inherits OnScreenKeyboard

    ''' <summary>
    ''' Start Tab Tip if not already started
    ''' </summary>
    Private Sub StartTabTip()
        ' Started latches after the keyboard has once been seen visible, so launching and waiting
        ' happen only on the first toggle.
        If Started Then Return
        Dim W As Stopwatch = New Stopwatch
        W.Start()
        If Not IsTabTipProcessOpen() Then
            Process.Start(Me.Filepath)
            ' Gives the freshly started process time to create its window before visibility is
            ' polled.
            Threading.Thread.Sleep(500)
        End If
        ' Toggles only when hidden, so a keyboard that is already up isn't hidden by the start-up
        ' step.
        If Not Me.OnVisible Then ToggleInternal()
        ' Polls every 100 ms and throws once more than 5000 ms have passed since the method began,
        ' including the launch delay.
        While Not Me.OnVisible
            If W.ElapsedMilliseconds > 5000 Then
                Throw New ApplicationException("Impossibile avviare la tastiera TabTip nel tempo di timeout")
            Else
                Threading.Thread.Sleep(100)
            End If
        End While
        Started = True
    End Sub

    ''' <summary>
    ''' The constructor throws when the executable is missing, which Init catches to leave Keyboard
    ''' empty.
    ''' </summary>
    Public Sub New()
        Filepath = Filename
        If Filepath Is Nothing Then
            Throw New ApplicationException("Il file " & Filepath & " non è stato trovato")
        End If
    End Sub

    Private Started As Boolean = False

    Private Const TabTipWindowClassName As String = "IPTIP_Main_Window"

    Private Const ApplicationFrameHostClassName As String = "ApplicationFrameWindow"

    Private Const CoreWindowClassName As String = "Windows.UI.Core.CoreWindow"

    Private Const TextInputApplicationCaption As String = "Microsoft Text Input Application"

    Public Shared ReadOnly Property Filename As String
        Get
            Dim File As String
            ' A 64-bit process uses TabTip.exe and a 32-bit one uses TabTip32.exe, both under the
            ' common program files ink folder.
            If System.Environment.Is64BitProcess Then
                File = System.IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles), "microsoft shared", "ink", "TabTip.exe")
            Else
                File = System.IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles), "microsoft shared", "ink", "TabTip32.exe")
            End If
            ' Returns Nothing instead of a path that doesn't exist, which IsPresent and the
            ' constructor rely on.
            If Not IO.File.Exists(File) Then
                Return Nothing
            End If
            Return File
        End Get
    End Property

    Public Shared ReadOnly Property IsPresent As Boolean
        Get
            Return (Filename IsNot Nothing)
        End Get
    End Property

    Private Function IsTabTipProcessOpen() As Boolean
        Dim TabTipProcesses() As System.Diagnostics.Process = Process.GetProcessesByName("TabTip")
        Return (TabTipProcesses IsNot Nothing) AndAlso (TabTipProcesses.Length > 0)
    End Function

    <ComImportAttribute()>
    <GuidAttribute("37c994e7-432b-4834-a2f7-dce1f13b834b")>
    <InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)>
    Public Interface ITipInvocation
        Sub Toggle(ByVal hwnd As IntPtr)
    End Interface


    ''' <summary>
    ''' Returns a tri-state result. False means disabled, or the DWM attribute read succeeded with a
    ''' value of zero. True means WS_VISIBLE is set. Nothing means the style and attribute checks
    ''' could not decide, so the caller must fall back.
    ''' </summary>
    Private Shared Function IsWindowVisibleByHandle(Handle As IntPtr) As Boolean?
        ' GWL_STYLE
        Dim wl As UInteger = API.GetWindowLong(Handle, -16)

        ' WS_DISABLED
        If (wl And &H8000000UL) <> 0UL Then Return False
        ' WS_VISIBLE
        If (wl And &H10000000UL) <> 0UL Then Return True

        Dim pvAttribute As Integer

        ' DWMWA_CLOAKED
        If (API.DwmGetWindowAttribute(Handle, 14, pvAttribute, 4UI) = 0) AndAlso (pvAttribute = 0) Then
            Return False
        End If

        ' For PC
        Return Nothing
    End Function

    Private Shared Function IsWin10OnScreenKeyboardVisible() As Boolean
        Dim HWNDKeyboard As IntPtr = API.FindWindow(TabTipWindowClassName, "")

        ' With no main TabTip window, the keyboard counts as hidden without further checks.
        If Not API.IsValidHandle(HWNDKeyboard) Then Return False

        Dim IsWindowVisible? As Boolean = IsWindowVisibleByHandle(HWNDKeyboard)

        ' Only an undecided result leads on to the search for the text input window.
        If IsWindowVisible.HasValue Then Return IsWindowVisible.Value

        ' For PC
        HWNDKeyboard = FindTextInputWindow()

        Return API.IsValidHandle(HWNDKeyboard)
    End Function


    ''' <summary>
    ''' Walks the top-level ApplicationFrameWindow windows one after another, passing the previous
    ''' handle as the child-after argument. In each it looks for a CoreWindow with the text input
    ''' caption. It returns IntPtr.Zero when the walk runs out.
    ''' </summary>
    Private Shared Function FindTextInputWindow() As IntPtr
        Dim HandleAppFrame As IntPtr = IntPtr.Zero

        Do
            HandleAppFrame = API.FindWindowEx(IntPtr.Zero, HandleAppFrame, ApplicationFrameHostClassName, Nothing)

            If API.IsValidHandle(HandleAppFrame) Then
                Dim HandleCoreWindow As IntPtr = API.FindWindowEx(HandleAppFrame, IntPtr.Zero, CoreWindowClassName, TextInputApplicationCaption)

                If API.IsValidHandle(HandleCoreWindow) Then Return HandleCoreWindow

            End If

        Loop While API.IsValidHandle(HandleAppFrame)

        Return IntPtr.Zero
    End Function

    Public Overrides Property OnVisible As Boolean
        Get
            Return IsWin10OnScreenKeyboardVisible()
        End Get
        Set(value As Boolean)
            ' Setting the current value does nothing, which avoids an extra toggle that would flip
            ' the keyboard back.
            If Me.OnVisible = value Then Return
            If value Then
                OnShow(Nothing)
            Else
                OnHide()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Calls Toggle on the COM object with the desktop window handle, and releases the COM object
    ''' even if the call throws.
    ''' </summary>
    Private Sub ToggleInternal()
        Dim HostObject As UIHostNoLaunch = Nothing
        Try
            HostObject = New UIHostNoLaunch()
            DirectCast(CObj(HostObject), ITipInvocation).Toggle(API.GetDesktopWindow())
        Finally
            If HostObject IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(HostObject)
        End Try
    End Sub

    ''' <summary>
    ''' The Control argument isn't used here. A hidden keyboard goes through the base Toggle, which
    ''' ends in OnToggle.
    ''' </summary>
    Public Overrides Sub OnShow(Control As Control)
        If Not OnVisible AndAlso Not OnVisible Then
            Me.Toggle()
        End If
    End Sub

    ''' <summary>
    ''' Only a visible keyboard is toggled, so hiding an already hidden keyboard does nothing.
    ''' </summary>
    Public Overrides Sub OnHide()
        If OnVisible Then
            Me.Toggle()
        End If
    End Sub

    Public Overrides Sub OnToggle(Control As Control)
        ' Computed before StartTabTip runs. On the first call with the keyboard hidden, this is
        ' False and StartTabTip's own toggle shows it. On later calls, Started is True, so this
        ' single toggle flips the keyboard. On a first call with the keyboard already visible,
        ' StartTabTip leaves it up and this toggle hides it.
        Dim NeedsToggle As Boolean = Started OrElse Me.OnVisible
        StartTabTip()
        If NeedsToggle Then ToggleInternal()
    End Sub

End Class
#End Region
