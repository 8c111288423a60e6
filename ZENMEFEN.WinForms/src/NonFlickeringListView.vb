''' <summary>
''' Turns on double-buffered painting for a ListView and filters its message notifications. Message
''' &amp;HF reaches the base handler only while no lock is held, and &amp;H14 never does. All other
''' messages pass through. RefreshLock sets the flag, and RefreshUnlock clears it and by default
''' repaints at once.
''' </summary>
Public Class NonFlickeringListView
    Inherits System.Windows.Forms.ListView

    Private pRefreshLock As Boolean = False
    Public Sub RefreshLock()
        pRefreshLock = True
    End Sub
    Public Sub RefreshUnlock(Optional ByVal Refresh As Boolean = True)
        pRefreshLock = False
        If Refresh Then Me.Refresh()
    End Sub

    Public Sub New()
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        Me.SetStyle(ControlStyles.EnableNotifyMessage, True)
    End Sub

    Protected Overrides Sub OnNotifyMessage(ByVal m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case &HF
                If Not pRefreshLock Then MyBase.OnNotifyMessage(m)
            Case &H14
                ' Ignore, this is the one causing the flicker !
            Case Else
                MyBase.OnNotifyMessage(m)
        End Select
    End Sub
End Class
