' A label used as a separator: it shows a centred bitmap, is docked to the top and never shows
' text. The Text and AutoSize setters throw away the value they are given. While the mouse is over
' it, the label paints itself in the system HotTrack colour. On mouse leave it restores the colour
' it had just before.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel

Public Class HorizontalSeparator
    Inherits Label
    ''' <summary>
    ''' Holds the back colour saved on mouse enter, which mouse leave puts back.
    ''' </summary>
    Private OldBackColor As Color

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As IContainer)
        MyClass.New()
        ' Adding the control to the container ties its disposal to that container's.
        If container IsNot Nothing Then
            container.Add(Me)
        End If
    End Sub

    Public Sub New()

        'Immagine bitmap e centrata
        MyBase.Image = My.Resources.HPoints
        MyBase.ImageAlign = ContentAlignment.MiddleCenter

        'BackColor di default
        OldBackColor = Me.BackColor

        'Dimensioni fisse, estetica simil MenuStrip
        AutoSize = False
        Text = ""
        Dock = DockStyle.Top
    End Sub

    <DefaultValue("")> _
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(value As String)
            ' The given value is dropped, so the text stays empty and only the image shows.
            MyBase.Text = ""
        End Set
    End Property

    <DefaultValue(GetType(DockStyle), "System.Windows.Forms.DockStyle.Top")> _
    Public Overrides Property Dock() As System.Windows.Forms.DockStyle
        Get
            Return MyBase.Dock
        End Get
        Set(value As System.Windows.Forms.DockStyle)
            MyBase.Dock = value
        End Set
    End Property

    <DefaultValue(False)> _
    Public Overrides Property AutoSize() As Boolean
        Get
            Return MyBase.AutoSize
        End Get
        Set(value As Boolean)
            ' Always forced to False, so the label keeps its set size instead of fitting its
            ' contents.
            MyBase.AutoSize = False
        End Set
    End Property

    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        MyBase.OnMouseEnter(e)
        ' The colour is read again on each enter, so a BackColor set after construction is the one
        ' that gets restored.
        OldBackColor = Me.BackColor
        Me.BackColor = SystemColors.HotTrack
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        Me.BackColor = OldBackColor
    End Sub
End Class
