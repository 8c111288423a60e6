' Provides a keyboard control that owns the current layout template. Assigning CurrentTemplate
' detaches the old template's rows by setting their Keyboard to Nothing, then attaches the new
' template's rows to this control.
Imports System.Drawing


Public Class KeyboardControl

    Private pCurrentTemplate As KeyboardTemplateInfo

    Public Property CurrentTemplate() As KeyboardTemplateInfo
        Get
            Return pCurrentTemplate
        End Get
        Set(ByVal value As KeyboardTemplateInfo)
            ' Devo sganciare il vecchio template?
            If Not pCurrentTemplate Is Nothing Then
                pCurrentTemplate.Rows.Keyboard = Nothing
            End If
            ' Aggancio il nuovo template
            pCurrentTemplate = value
            If Not pCurrentTemplate Is Nothing Then
                pCurrentTemplate.Rows.Keyboard = Me
            End If
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Only the case with no template is handled here; when a template is set, this override
        ' draws nothing.
        If pCurrentTemplate Is Nothing Then
            e.Graphics.Clear(BackColor)
        End If
    End Sub

End Class
