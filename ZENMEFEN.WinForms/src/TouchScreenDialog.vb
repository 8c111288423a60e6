''' <summary>
''' Base form of the touch dialogs, written from what _TouchInputBox and _TouchMessageBox2 use: the
''' title metrics they set, WorkingAreaChange when the working area of the screen changes (e.g. a
''' docked keyboard), and ShowDialog open to overriding. The window keeps its own caption.
''' </summary>
Public Class TouchScreenDialog
    Inherits Form

    Public Class WorkingAreaChangeEventArgs
        Inherits EventArgs
    End Class

    Public Event WorkingAreaChange(ByVal sender As Object, ByVal e As WorkingAreaChangeEventArgs)

    Public Property TitleFont As Font
    Public Property TitleHeight As Integer
    Public Property TitleAlignment As StringAlignment = StringAlignment.Near

    Private LastWorkingArea As Rectangle

    Public Sub New()
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        AddHandler Microsoft.Win32.SystemEvents.UserPreferenceChanged, AddressOf UserPreferenceChanged
        AddHandler Microsoft.Win32.SystemEvents.DisplaySettingsChanged, AddressOf DisplaySettingsChanged
    End Sub

    Public Overridable Shadows Function ShowDialog() As DialogResult
        Return MyBase.ShowDialog()
    End Function

    Public Overridable Shadows Function ShowDialog(ByVal owner As IWin32Window) As DialogResult
        Return MyBase.ShowDialog(owner)
    End Function

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        LastWorkingArea = Screen.FromControl(Me).WorkingArea
        MyBase.OnLoad(e)
    End Sub

    Private Sub UserPreferenceChanged(ByVal sender As Object, ByVal e As Microsoft.Win32.UserPreferenceChangedEventArgs)
        CheckWorkingArea()
    End Sub

    Private Sub DisplaySettingsChanged(ByVal sender As Object, ByVal e As EventArgs)
        CheckWorkingArea()
    End Sub

    Private Sub CheckWorkingArea()
        If IsDisposed OrElse Not IsHandleCreated Then Return
        Dim Area As Rectangle = Screen.FromControl(Me).WorkingArea
        If Area = LastWorkingArea Then Return
        LastWorkingArea = Area
        RaiseEvent WorkingAreaChange(Me, New WorkingAreaChangeEventArgs)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        RemoveHandler Microsoft.Win32.SystemEvents.UserPreferenceChanged, AddressOf UserPreferenceChanged
        RemoveHandler Microsoft.Win32.SystemEvents.DisplaySettingsChanged, AddressOf DisplaySettingsChanged
        MyBase.Dispose(disposing)
    End Sub
End Class
