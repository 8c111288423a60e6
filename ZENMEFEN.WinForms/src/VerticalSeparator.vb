' A Label docked to the left that shows a centred image, keeps its text empty and AutoSize off,
' and takes the hot-track colour while the mouse is over it.
Imports System.ComponentModel

''' <summary>
''' Vertical separator.
''' </summary>
Public Class VerticalSeparator
  Inherits Label

  ''' <summary>
  ''' Back colour captured on mouse enter and put back on mouse leave.
  ''' </summary>
  Private OldBackColor As Color

  Public Sub New()
    Me.Image = My.Resources.VPoints
    Me.ImageAlign = ContentAlignment.MiddleCenter
    OldBackColor = Me.BackColor
    Me.AutoSize = False
    Me.Text = ""
    Me.Dock = DockStyle.Left
  End Sub

  <DefaultValue("")> _
  Overrides Property Text() As String
    Get
      Return MyBase.Text
    End Get
    Set(ByVal Value As String)
      ' Any assigned text is discarded, so the label never shows text.
      MyBase.Text = ""
    End Set
  End Property
  <DefaultValue(GetType(DockStyle), "System.Windows.Forms.DockStyle.Left")> _
  Overrides Property Dock() As DockStyle
    Get
      Return MyBase.Dock
    End Get
    Set(ByVal Value As DockStyle)
      MyBase.Dock = Value
    End Set
  End Property
  <DefaultValue(False)> _
  Overrides Property AutoSize() As Boolean
    Get
      Return MyBase.AutoSize
    End Get
    Set(ByVal Value As Boolean)
      ' The value is ignored, so AutoSize stays off and the size is never computed from content.
      MyBase.AutoSize = False
    End Set
  End Property
  Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
    MyBase.OnMouseEnter(e)
    ' Read again here so colour changes made after construction are the ones restored on leave.
    OldBackColor = Me.BackColor
    Me.BackColor = SystemColors.HotTrack
  End Sub
  Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
    MyBase.OnMouseLeave(e)
    Me.BackColor = OldBackColor
  End Sub
End Class
