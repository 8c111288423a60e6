Imports System.Runtime.InteropServices

Namespace API

    ''' <summary>Failure of a native API call</summary>
    Public Class ApiException
        Inherits Exception
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class

    ''' <summary>kernel32 calls used by Device.Clock</summary>
    Public Class PInvoke
        <StructLayout(LayoutKind.Sequential)>
        Public Structure SYSTEMTIME
            Public Year, Month, DayOfWeek, Day, Hour, Minute, Second, Milliseconds As Short
        End Structure

        <DllImport("kernel32.dll", SetLastError:=True)>
        Public Shared Function SetLocalTime(ByRef Time As SYSTEMTIME) As Boolean
        End Function

        <DllImport("kernel32.dll")>
        Public Shared Function QueryPerformanceCounter(ByRef Count As Long) As Boolean
        End Function

        <DllImport("kernel32.dll")>
        Public Shared Function QueryPerformanceFrequency(ByRef Frequency As Long) As Boolean
        End Function
    End Class

End Namespace
