Imports System.Runtime.InteropServices

''' <summary>
''' user32/dwmapi calls of the on-screen keyboards (Windows only; reached only when TabTip or osk
''' exist). ApiException is ZENMEFEN.API.ApiException.
''' </summary>
Friend Class API

    <StructLayout(LayoutKind.Sequential)>
    Public Structure RECT
        Public Left, Top, Right, Bottom As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure WINDOWPLACEMENT
        Public length, flags, showCmd As Integer
        Public ptMinPosition, ptMaxPosition As Point
        Public rcNormalPosition As RECT
    End Structure

    ''' <summary>WINDOWPLACEMENT.showCmd values (SW_*)</summary>
    Public Enum ShowWindowStatus As Integer
        Hide = 0
        Minimized = 2
    End Enum

    Public Enum ShowWindowCommands As Integer
        Minimize = 6
        Restore = 9
    End Enum

    <DllImport("user32.dll", CharSet:=CharSet.Auto)>
    Public Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto)>
    Public Shared Function FindWindowEx(ByVal hwndParent As IntPtr, ByVal hwndChildAfter As IntPtr, ByVal lpszClass As String, ByVal lpszWindow As String) As IntPtr
    End Function

    <DllImport("user32.dll")>
    Public Shared Function GetWindowLong(ByVal hWnd As IntPtr, ByVal nIndex As Integer) As UInteger
    End Function

    <DllImport("dwmapi.dll")>
    Public Shared Function DwmGetWindowAttribute(ByVal hwnd As IntPtr, ByVal dwAttribute As Integer, ByRef pvAttribute As Integer, ByVal cbAttribute As UInteger) As Integer
    End Function

    <DllImport("user32.dll")>
    Public Shared Function GetDesktopWindow() As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="GetWindowPlacement")>
    Private Shared Function GetWindowPlacementNative(ByVal hWnd As IntPtr, ByRef lpwndpl As WINDOWPLACEMENT) As Boolean
    End Function

    Public Shared Function GetWindowPlacement(ByVal hWnd As IntPtr, ByRef lpwndpl As WINDOWPLACEMENT) As Boolean
        lpwndpl.length = Marshal.SizeOf(GetType(WINDOWPLACEMENT))
        Return GetWindowPlacementNative(hWnd, lpwndpl)
    End Function

    <DllImport("user32.dll")>
    Public Shared Function ShowWindow(ByVal hWnd As IntPtr, ByVal nCmdShow As ShowWindowCommands) As Boolean
    End Function

    <DllImport("user32.dll")>
    Public Shared Function GetWindowRect(ByVal hWnd As IntPtr, ByRef lpRect As RECT) As Boolean
    End Function

    <DllImport("user32.dll")>
    Public Shared Function MoveWindow(ByVal hWnd As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Boolean) As Boolean
    End Function

    Public Shared Function IsValidHandle(ByVal Handle As IntPtr) As Boolean
        Return Handle <> IntPtr.Zero
    End Function

End Class
