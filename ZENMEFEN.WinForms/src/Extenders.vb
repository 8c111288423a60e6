''' <summary>
''' Extension helpers for WinForms controls: pausing and resuming a control's painting with the
''' WM_SETREDRAW message, setting progress bar values clamped to the maximum, appending optionally
''' coloured text to the end of a RichTextBox, and saving and restoring a ListView's top visible
''' item. Each AddText overload wraps its edits in SuspendDrawing and ResumeDrawing inside
''' Try/Finally, so painting is switched back on even if an edit throws. A control stays unpainted
''' until ResumeDrawing is called, so the two calls must be paired. The value from GetScrollPosition
''' is meant to be passed back to SetScrollPosition.
''' </summary>
Public Module Extenders
#Region "  Suspend Drawing  "

    Private Const WM_SETREDRAW As Integer = 11

    ''' <summary>
    ''' The Boolean wParam carries the redraw flag: False stops painting and True allows it again.
    ''' </summary>
    Private Declare Function SendMessage Lib "user32.dll" Alias "SendMessageA" (hwnd As IntPtr, wMsg As Integer, wParam As Boolean, lParam As IntPtr) As Integer

    <System.Runtime.CompilerServices.Extension>
    Public Sub SuspendDrawing(target As System.Windows.Forms.Control)
        ' Reading Handle forces the window handle to be created if it does not exist yet.
        SendMessage(target.Handle, WM_SETREDRAW, False, IntPtr.Zero)
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub ResumeDrawing(target As System.Windows.Forms.Control)
        ResumeDrawing(target, True)
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub ResumeDrawing(target As System.Windows.Forms.Control, Redraw As Boolean)
        ' Turning redraw back on does not repaint what changed while it was off, so Refresh is
        ' needed for that unless the caller passes False.
        SendMessage(target.Handle, WM_SETREDRAW, True, IntPtr.Zero)

        If Redraw Then
            target.Refresh()
        End If
    End Sub

#End Region
#Region "  Controls  "

    <System.Runtime.CompilerServices.Extension>
    Public Sub SetValue(target As System.Windows.Forms.ProgressBar, Value As Integer, Optional Maximum As Integer = -1)
        ' The default Maximum of -1 keeps the current maximum. The value is lowered before the
        ' maximum is, so it never sits above the new maximum. Example: value 80 and Maximum 50
        ' sets the value to 50 and the maximum to 50; a requested Value of 70 then also becomes
        ' 50.
        If Maximum > -1 Then
            If target.Value > Maximum Then
                target.Value = Maximum
            End If

            target.Maximum = Maximum
        End If

        If Value > target.Maximum Then
            target.Value = target.Maximum
        Else
            target.Value = Value
        End If
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub SetValue(target As System.Windows.Forms.ToolStripProgressBar, Value As Integer, Optional Maximum As Integer = -1)
        If Maximum > -1 Then
            If target.Value > Maximum Then
                target.Value = Maximum
            End If

            target.Maximum = Maximum
        End If

        If Value > target.Maximum Then
            target.Value = target.Maximum
        Else
            target.Value = Value
        End If
    End Sub

    <System.Runtime.CompilerServices.Extension> _
    Public Sub AddText(Ctrl As RichTextBox, Text As String)
        ' Windows CRLF breaks become a single CR, the same terminator AddLine appends.
        Text = Text.Replace(vbCrLf, vbCr)

        With Ctrl
            SuspendDrawing(Ctrl)
            Try
                ' Collapsing the selection to the end makes SelectedText insert there rather than
                ' replace whatever the user had selected.
                .Select(.TextLength, 0)
                .SelectedText = Text
                ' Moving the caret past the new text lets ScrollToCaret bring the last line into
                ' view.
                .Select(.TextLength, 0)
                .ScrollToCaret()
            Finally
                ResumeDrawing(Ctrl)
            End Try
        End With
    End Sub
    <System.Runtime.CompilerServices.Extension> _
    Public Sub AddLine(Ctrl As RichTextBox, Text As String)
        AddText(Ctrl, Text & vbCr)
    End Sub

    <System.Runtime.CompilerServices.Extension> _
    Public Sub AddText(Ctrl As RichTextBox, Text As String, ForeColor As Drawing.Color)
        Text = Text.Replace(vbCrLf, vbCr)

        With Ctrl
            SuspendDrawing(Ctrl)
            Try
                .Select(.TextLength, 0)
                ' Colour set on an empty selection applies to the text inserted next.
                .SelectionColor = ForeColor
                .SelectionStart = .TextLength
                .SelectedText = Text
                .Select(.TextLength, 0)
                .ScrollToCaret()
            Finally
                ResumeDrawing(Ctrl)
            End Try
        End With
    End Sub
    <System.Runtime.CompilerServices.Extension> _
    Public Sub AddLine(Ctrl As RichTextBox, Text As String, ForeColor As Drawing.Color)
        AddText(Ctrl, Text & vbCr, ForeColor)
    End Sub

    <System.Runtime.CompilerServices.Extension> _
    Public Sub AddText(Ctrl As RichTextBox, Text As String, ForeColor As Drawing.Color, BackColor As Drawing.Color)
        Text = Text.Replace(vbCrLf, vbCr)

        With Ctrl
            SuspendDrawing(Ctrl)
            Try
                .Select(.TextLength, 0)
                .SelectionColor = ForeColor
                ' The background colour is applied to the inserted text in the same way as the
                ' foreground colour.
                .SelectionBackColor = BackColor
                .SelectionStart = .TextLength
                .SelectedText = Text
                .Select(.TextLength, 0)
                .ScrollToCaret()
            Finally
                ResumeDrawing(Ctrl)
            End Try
        End With
    End Sub

    <System.Runtime.CompilerServices.Extension> _
    Public Sub AddLine(Ctrl As RichTextBox, Text As String, ForeColor As Drawing.Color, BackColor As Drawing.Color)
        AddText(Ctrl, Text & vbCr, ForeColor, BackColor)
    End Sub

    <System.Runtime.CompilerServices.Extension> _
    Public Function GetScrollPosition(Control As System.Windows.Forms.ListView) As Integer
        If Control.Items.Count <= 0 Then
            ' -1 marks an empty list; SetScrollPosition treats it as out of range.
            Return -1
        End If
        Return Control.TopItem.Index
    End Function

    <System.Runtime.CompilerServices.Extension> _
    Public Sub SetScrollPosition(Control As System.Windows.Forms.ListView, ScrollPosition As Integer)
        ' Position 0 and out-of-range values both fall through to item 0. Example: with 10 items,
        ' 12 shows item 0 at the top. With no items, nothing changes.
        If ScrollPosition > 0 AndAlso ScrollPosition < Control.Items.Count Then
            Control.TopItem = Control.Items(ScrollPosition)
        ElseIf Control.Items.Count > 0 Then
            Control.TopItem = Control.Items(0)
        End If
    End Sub

#End Region
End Module
