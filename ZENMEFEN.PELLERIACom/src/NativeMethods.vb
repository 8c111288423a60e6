Friend Module NativeMethods

    Private Declare Function SendMessageApi Lib "user32.dll" Alias "SendMessageW" (hWnd As IntPtr, Msg As Integer, wParam As IntPtr, lParam As IntPtr) As IntPtr

    ''' <summary>
    ''' Win32 SendMessage. Where user32 or its entry point is missing (Mono on Linux) nothing is sent
    ''' and Zero is returned: the callers suspend the layout with SuspendLayout as well.
    ''' </summary>
    Public Function SendMessage(hWnd As IntPtr, Msg As WindowMessages, wParam As Boolean, lParam As Integer) As IntPtr
        Try
            Return SendMessageApi(hWnd, Msg, New IntPtr(If(wParam, 1, 0)), New IntPtr(lParam))
        Catch ex As TypeLoadException
            Return IntPtr.Zero
        End Try
    End Function

End Module
