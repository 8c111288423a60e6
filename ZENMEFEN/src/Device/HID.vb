Namespace Device
    ''' <summary>Human interface devices</summary>
    Public Class HID
        ''' <summary>True if a keyboard is attached (Linux: a "-kbd" input device; elsewhere assumed present)</summary>
        Public Shared ReadOnly Property IsKeyboardAttached As Boolean
            Get
                Const InputDevices As String = "/dev/input/by-path"
                Return Not IO.Directory.Exists(InputDevices) OrElse IO.Directory.GetFiles(InputDevices, "*-kbd").Length > 0
            End Get
        End Property
    End Class
End Namespace
