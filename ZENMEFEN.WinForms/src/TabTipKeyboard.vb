Imports System.Runtime.InteropServices

''' <summary>
''' The TabTip host COM class that ToggleInternal creates (Windows 8+ only). Elsewhere TabTip.exe
''' is absent, the constructor throws and Init reports no keyboard, so this is never created.
''' </summary>
Partial Public Class TabTipKeyboard
    <ComImport(), Guid("4ce576fa-83dc-4f88-951c-9d0782b4e376")>
    Friend Class UIHostNoLaunch
    End Class
End Class
