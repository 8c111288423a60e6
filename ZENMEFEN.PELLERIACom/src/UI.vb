' Helpers for Windows Forms DPI handling, toolbar image scaling and keeping forms on screen. When
' a form's DPI changes, Form_DpiChanged freezes layout and painting, calls ResizeComponents, then
' queues a deferred layout pass through BeginInvoke. ResizeComponent rebuilds a recorded
' component's font and image from its stored original values times GetScaleFactor, using
' HighQualityScaleImage for bitmaps. FormsData is the shared state: FormClosed drops a form's
' record, and the Unregister methods search it to remove single components.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Friend Module UI

    Public Const EnableDPIProcessing As Boolean = False
    Private Delegate Sub FixToolStripsResizingDelegate(Form As Form)
    ''' <summary>
    ''' One record per form, searched linearly by FindForm and FindFormDPIDataInfo; Form_FormClosed
    ''' removes a form's record.
    ''' </summary>
    Private FormsData As New FormDPIDataList
    ''' <summary>
    ''' Kept in a field so each BeginInvoke in FixToolStripsResizingAsync reuses this single
    ''' delegate instance.
    ''' </summary>
    Private FixToolStripsResizingMarshaller As FixToolStripsResizingDelegate = AddressOf FixToolStripsResizing

#Region "Form Resize"

    ''' <summary>
    ''' The sender is converted straight to Form, so the handler assumes it is only attached to
    ''' Form.DpiChanged.
    ''' </summary>
    Private Sub Form_DpiChanged(sender As Object, e As DpiChangedEventArgs)

        Dim FRM As Form = sender

        If StartParams.Debug Then
            AddLog(EventType.Debug, "Form " & CType(sender, Form).Name & ":  DPI Changed. DPI: " & e.DeviceDpiOld & " ---> " & e.DeviceDpiNew & ". AutoScaleMode: " & FRM.AutoScaleMode.ToString() & ", AutoScaleDimensions: " & FRM.AutoScaleDimensions.ToString() & " --> " & FRM.CurrentAutoScaleDimensions.ToString)
        End If

        ' The Finally block turns redraw back on and resumes layout even if resizing throws;
        ' otherwise the form would stay frozen and unpainted.
        Try
            FRM.SuspendLayout()
            ' The IsHandleCreated check avoids creating a window handle just to send WM_SETREDRAW.
            If FRM.IsHandleCreated Then SendMessage(FRM.Handle, WindowMessages.WM_SETREDRAW, False, 0)
            ResizeComponents(sender)
            ' BeginInvoke posts the call to the form's message queue, so the extra layout pass
            ' runs after this handler has returned.
            FixToolStripsResizingAsync(sender)
        Finally
            If FRM.IsHandleCreated Then SendMessage(FRM.Handle, WindowMessages.WM_SETREDRAW, True, 0)
            FRM.ResumeLayout(True)
            ' Turning WM_SETREDRAW back on does not repaint by itself, so Refresh forces the
            ' repaint.
            FRM.Refresh()
        End Try

    End Sub

    ''' <summary>
    ''' Detaches both handlers and drops the form's record so FormsData no longer holds the closed
    ''' form.
    ''' </summary>
    Private Sub Form_FormClosed(sender As Object, e As EventArgs)

        Dim FRM As Form = sender

        RemoveHandler FRM.DpiChanged, AddressOf Form_DpiChanged
        RemoveHandler FRM.FormClosed, AddressOf Form_FormClosed

        FormsData.Remove(FRM)

    End Sub

    Public Sub ResizeComponents(Frm As Form)

    End Sub

    ''' <summary>
    ''' Returns the same Font instance when the size already matches; otherwise a new Font with the
    ''' same name and style, e.g. 9 pt to 13.5 pt. The old font is not disposed here.
    ''' </summary>
    Public Function ChangeSize(F As Font, NewSize As Single) As Font

        If F.SizeInPoints <> NewSize Then Return New Font(F.Name, NewSize, F.Style, GraphicsUnit.Point)

        Return F

    End Function

    ''' <summary>
    ''' Fonts and images are always rebuilt from the recorded FontSize, OriginalSize and
    ''' FullSizeImage, never from the current values, so repeated DPI changes do not compound. With
    ''' FontSize 9 and a factor of 1.5 the font becomes 13.5 pt.
    ''' </summary>
    Private Sub ResizeComponent(Info As ComponentDPIDataInfo)

        ' Static locals are set once, on the first call, and reused afterwards.
        Static TSType As Type = GetType(ToolStrip)
        Static TSIType As Type = GetType(ToolStripItem)
        Static BtnType As Type = GetType(Button)
        Static LnkType As Type = GetType(LinkLabel)
        Static LblType As Type = GetType(Label)
        Static CtrlType As Type = GetType(Control)
        Static FrmType As Type = GetType(Form)

        Dim T As Type = Info.Component.GetType

        ' IsSubclassOf excludes the type itself and Form is excluded explicitly, so only derived
        ' controls other than forms get scaled fonts; a FontSize of 0 means no font is recorded.
        If T.IsSubclassOf(CtrlType) AndAlso Not T.IsSubclassOf(FrmType) AndAlso Info.FontSize > 0 Then
            With CType(Info.Component, Control)
                .Font = ChangeSize(.Font, Info.FontSize * GetScaleFactor(Info.Form))
                If StartParams.Debug Then AddLog(EventType.Debug, "ResizeComponent. ScaleFactor: " & GetScaleFactor(Info.Form) & ", Control: " & .Name & ", Font = " & .Font.ToString() & " (" & Info.FontSize & " --> " & .Font.SizeInPoints & " pt)")
            End With
        End If

        ' Is matches the exact type only, so types derived from ToolStrip, such as MenuStrip, do
        ' not enter this branch.
        If T Is TSType Then
            With CType(Info.Component, ToolStrip)
                ' An empty OriginalSize means no icon size was recorded, and the strip's scaling
                ' size is left alone.
                If Info.OriginalSize <> Size.Empty Then
                    SetToolStripImageScalingSize(CType(Info.Component, ToolStrip), GetNewSize(Info.OriginalSize, GetScaleFactor(Info.Form)))
                    If StartParams.Debug Then AddLog(EventType.Debug, "ResizeComponent. ScaleFactor: " & GetScaleFactor(Info.Form) & ", Toolstrip: " & .Name & ", ImageScalingSize = " & CType(Info.Component, ToolStrip).ImageScalingSize.ToString())
                End If
            End With
        ElseIf T.IsSubclassOf(TSIType) Then
            With CType(Info.Component, ToolStripItem)
                ' The image is rebuilt only when the item currently shows an image and a full-size
                ' source was recorded.
                If Info.OriginalSize <> Size.Empty AndAlso .Image IsNot Nothing AndAlso Info.FullSizeImage IsNot Nothing Then
                    .Image = HighQualityScaleImage(Info.FullSizeImage, GetNewSize(Info.OriginalSize, GetScaleFactor(Info.Form)))
                    If StartParams.Debug Then AddLog(EventType.Debug, "ResizeComponent. ScaleFactor: " & GetScaleFactor(Info.Form) & ", ToolStripItem: " & .Name & ", Image.Size = " & CType(Info.Component, ToolStripItem).Image.Size.ToString())
                End If
                If Info.FontSize > 0 Then .Font = ChangeSize(.Font, Info.FontSize * GetScaleFactor(Info.Form))
                If StartParams.Debug Then AddLog(EventType.Debug, "ResizeComponent. ScaleFactor: " & GetScaleFactor(Info.Form) & ", ToolStripItem: " & .Name & ", Font = " & .Font.ToString() & " (" & Info.FontSize & " --> " & .Font.SizeInPoints & " pt)")
            End With
        End If

        ' This chain is independent of the ToolStrip one above and also uses exact type matches,
        ' so subclasses of Button, LinkLabel or Label are skipped.
        If T Is BtnType Then
            With CType(Info.Component, Button)
                If .Image IsNot Nothing AndAlso Info.FullSizeImage IsNot Nothing Then
                    .Image = HighQualityScaleImage(Info.FullSizeImage, GetNewSize(Info.OriginalSize, GetScaleFactor(Info.Form)))
                    If StartParams.Debug Then AddLog(EventType.Debug, "ResizeComponent. ScaleFactor: " & GetScaleFactor(Info.Form) & ", Button: " & .Name & ", Size = " & CType(Info.Component, Button).Image.Size.ToString())
                End If
            End With
        ElseIf T Is LnkType Then
            With CType(Info.Component, LinkLabel)
                If .Image IsNot Nothing AndAlso Info.FullSizeImage IsNot Nothing Then
                    .Image = HighQualityScaleImage(Info.FullSizeImage, GetNewSize(Info.OriginalSize, GetScaleFactor(Info.Form)))
                    If StartParams.Debug Then AddLog(EventType.Debug, "ResizeComponent. ScaleFactor: " & GetScaleFactor(Info.Form) & ", LinkLabel: " & .Name & ", Size = " & CType(Info.Component, LinkLabel).Image.Size.ToString())
                End If
            End With
        ElseIf T Is LblType Then
            With CType(Info.Component, Label)
                If .Image IsNot Nothing AndAlso Info.FullSizeImage IsNot Nothing Then
                    .Image = HighQualityScaleImage(Info.FullSizeImage, GetNewSize(Info.OriginalSize, GetScaleFactor(Info.Form)))
                    If StartParams.Debug Then AddLog(EventType.Debug, "ResizeComponent. ScaleFactor: " & GetScaleFactor(Info.Form) & ", Label: " & .Name & ", Size = " & CType(Info.Component, Label).Image.Size.ToString())
                End If
            End With
        End If

    End Sub

    ''' <summary>
    ''' PerformLayout forces a layout pass so strips recompute their size after the image scaling
    ''' size has changed.
    ''' </summary>
    Private Sub FixToolStripsResizing(Form As Form)
        If Form Is Nothing Then Return
        Form.PerformLayout()
    End Sub

    Private Sub FixToolStripsResizingAsync(Form As Form)
        Form.BeginInvoke(FixToolStripsResizingMarshaller, Form)
    End Sub

    ''' <summary>
    ''' AutoSize is off while the scaling size changes under suspended layout; it is turned on after
    ''' ResumeLayout so the strip resizes once to fit. AutoSize ends up True whatever it was before.
    ''' </summary>
    Private Sub SetToolStripImageScalingSize(TS As ToolStrip, NewSize As Size)
        With TS
            .SuspendLayout()
            .AutoSize = False
            .ImageScalingSize = NewSize
            .ResumeLayout()
            .AutoSize = True
        End With
    End Sub

    ''' <summary>
    ''' Square overload: 24 becomes a 24x24 scaling size.
    ''' </summary>
    Private Sub SetToolStripImageScalingSize(TS As ToolStrip, NewSize As Integer)
        SetToolStripImageScalingSize(TS, New Size(NewSize, NewSize))
    End Sub

    ''' <summary>
    ''' Returns 1 for any form, so GetNewSize and the font scaling in ResizeComponent reproduce the
    ''' recorded values.
    ''' </summary>
    Public Function GetScaleFactor(Optional Form As Form = Nothing) As Single

        Return 1

    End Function

#End Region

#Region "Form Register"


    Public Sub RegisterForm(Frm As Form)

    End Sub

    Public Sub RegisterContainerControl(Ctrl As ContainerControl)

    End Sub


    Private Sub RegisterComponentRecursive(Ctrl As Control, Optional Frm As Form = Nothing, Optional Level As Integer = 0)

    End Sub

    Private Sub RegisterComponentRecursive(TSI As ToolStripItem, Optional Frm As Form = Nothing, Optional Level As Integer = 0)

    End Sub

    ''' <summary>
    ''' The Single products are converted to Integer with round-half-to-even: 16x16 at 1.25 gives
    ''' 20x20, and 18 at 1.25 (22.5) gives 22.
    ''' </summary>
    Private Function GetNewSize(OriginalSize As Size, ScaleFactor As Single) As Size

        Return New Size(OriginalSize.Width * ScaleFactor, OriginalSize.Height * ScaleFactor)

    End Function


#End Region

#Region "Form Unregister"

    ''' <summary>
    ''' Returns the form of the first record that contains the component, or Nothing when no record
    ''' does.
    ''' </summary>
    Private Function FindForm(Component As Component) As Form

        For Each FDD As FormDPIDataInfo In FormsData
            If FDD.Contains(Component) Then Return FDD(Component).Form
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Same search as FindForm, but returns the whole record so callers can remove entries from it.
    ''' </summary>
    Private Function FindFormDPIDataInfo(Component As Component) As FormDPIDataInfo

        For Each FDD As FormDPIDataInfo In FormsData
            If FDD.Contains(Component) Then Return FDD
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Removes the strip and its direct Items from the record that holds the strip; nothing happens
    ''' when no record contains it.
    ''' </summary>
    Public Sub UnregisterToolStrip(TS As ToolStrip)

        Dim FDDI As FormDPIDataInfo = FindFormDPIDataInfo(TS)

        If FDDI Is Nothing Then Exit Sub

        FDDI.Remove(TS)
        For Each TSI As ToolStripItem In TS.Items
            FDDI.Remove(TSI)
        Next

    End Sub

    Public Sub UnregisterControl(Ctrl As Control)

        Dim FDDI As FormDPIDataInfo = FindFormDPIDataInfo(Ctrl)

        If FDDI Is Nothing Then Exit Sub
        FDDI.Remove(Ctrl)

    End Sub

    ''' <summary>
    ''' Works only on descendants of Ctrl, not Ctrl itself. ToolStrips are handed to
    ''' UnregisterToolStrip and not searched further. Buttons, Labels and LinkLabels are removed
    ''' only while they show an image. Any other control is searched only if it has children.
    ''' </summary>
    Public Sub UnregisterControlsRecursive(Ctrl As Control)

        Static TSType As Type = GetType(ToolStrip)
        Static BtnType As Type = GetType(Button)
        Static LblType As Type = GetType(Label)
        Static LnkType As Type = GetType(LinkLabel)

        For Each C As Control In Ctrl.Controls
            If C.GetType Is TSType Then
                UnregisterToolStrip(C)
            ElseIf C.GetType Is BtnType Then
                If CType(C, Button).Image IsNot Nothing Then UnregisterControl(C)
            ElseIf C.GetType Is LblType Then
                If CType(C, Label).Image IsNot Nothing Then UnregisterControl(C)
            ElseIf C.GetType Is LnkType Then
                If CType(C, LinkLabel).Image IsNot Nothing Then UnregisterControl(C)
            Else
                If C.Controls.Count > 0 Then UnregisterControlsRecursive(C)
            End If
        Next
    End Sub


#End Region

#Region "Register ToolStrip"

    ''' <summary>
    ''' Scales each item's current image to the strip's ImageScalingSize and, in debug mode, logs
    ''' the count and the elapsed time.
    ''' </summary>
    Private Sub ResizeImages(TS As ToolStrip)

        Dim SW As New Stopwatch
        Dim n As Integer = 0
        SW.Start()

        For Each TSI As ToolStripItem In TS.Items
            If TSI.Image IsNot Nothing Then
                If StartParams.Debug Then AddLog(EventType.Debug, "ResizeImages: " & TS.Name & "." & TSI.Name & ". Size: " & TSI.Image.Size.ToString() & " ---> " & TS.ImageScalingSize.ToString())
                TSI.Image = HighQualityScaleImage(TSI.Image, TS.ImageScalingSize)
                n += 1
            End If
        Next

        If StartParams.Debug Then
            AddLog(EventType.Debug, "ResizeImages processed " & n & " images in " & SW.ElapsedMilliseconds.ToString("N0") & " mSec")
        End If

    End Sub

    Public Sub RegisterToolStrip(TS As ToolStrip, Optional OriginalIconSize As Integer = 0)

        ResizeImages(TS)

    End Sub

    Public Sub RegisterToolStrips(TSC As ToolStripContainer, OriginalIconSize As Integer)

    End Sub

    Public Sub RegisterToolStrips(TSP As ToolStripPanel, OriginalIconSize As Integer)

    End Sub

    Public Sub RegisterToolStripsRecursive(Ctrl As Control, Optional OriginalIconSize As Integer = 0)

    End Sub

    ''' <summary>
    ''' Each child control is passed to the single-argument overload, which takes a ToolStrip, so
    ''' every child is converted to ToolStrip.
    ''' </summary>
    Private Sub ResizeToolStripImages(TSP As ToolStripPanel, OriginalIconSize As Integer)

        For Each TS As Control In TSP.Controls
            ResizeToolStripImages(TS)
        Next

    End Sub

    Private Sub ResizeToolStripImages(TSC As ToolStripContainer, OriginalIconSize As Integer)

        For Each TS As Control In TSC.Controls
            ResizeToolStripImages(TS)
        Next

    End Sub


    ''' <summary>
    ''' Only square images whose width differs from the scaling width are scaled. With
    ''' ImageScalingSize 24x24, a 16x16 image becomes 24x24, while a 16x24 image is left as it is.
    ''' </summary>
    Private Sub ResizeToolStripImages(TS As ToolStrip)

        Dim TSW As Integer

        TSW = TS.ImageScalingSize.Width

        For Each TSI As ToolStripItem In TS.Items

            If StartParams.Debug AndAlso TSI.Image IsNot Nothing Then
                AddLog(EventType.Debug, "  START ResizeToolStripImages: " & TSI.Name & ", image size: " & TSI.Image.Size.Width & ", dest size: " & TSW)
            End If

            If TSI.Image IsNot Nothing AndAlso TSI.Image.Size.Width = TSI.Image.Size.Height AndAlso TSI.Image.Size.Width <> TSW Then
                TSI.Image = HighQualityScaleImage(TSI.Image, TSW)
            End If

            If StartParams.Debug AndAlso TSI.Image IsNot Nothing Then
                AddLog(EventType.Debug, "  END ResizeToolStripImages: " & TSI.Name & ", new image size: " & TSI.Image.Size.Width)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Returns Nothing for Nothing and the same instance when the size already matches. Otherwise
    ''' it draws onto a new 32bpp ARGB bitmap, stretching to DestSize without keeping the aspect
    ''' ratio. The caller owns the new bitmap, and the original is not disposed.
    ''' </summary>
    Public Function HighQualityScaleImage(Original As Image, DestSize As Size) As Bitmap
        If Original Is Nothing Then Return Nothing
        If Original.Size.Equals(DestSize) Then Return CType(Original, Bitmap) ' no need to resize a bitmap
        Dim ResizedBitmap = New System.Drawing.Bitmap(DestSize.Width, DestSize.Height, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
        Using G As Graphics = Graphics.FromImage(ResizedBitmap)
            G.InterpolationMode = InterpolationMode.HighQualityBilinear
            G.DrawImage(Original, 0, 0, ResizedBitmap.Width, ResizedBitmap.Height)
        End Using
        Return ResizedBitmap
    End Function

    Public Function HighQualityScaleImage(Original As Image, DestSize As Integer) As Bitmap
        If Original Is Nothing Then Return Nothing
        ' Only the width is compared, so a 24x32 image asked for size 24 comes back unchanged; any
        ' other image is stretched to a DestSize x DestSize square.
        If Original.Size.Width = DestSize Then Return CType(Original, Bitmap) ' no need to resize a bitmap
        Dim ResizedBitmap = New System.Drawing.Bitmap(DestSize, DestSize, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
        Using G As Graphics = Graphics.FromImage(ResizedBitmap)
            G.InterpolationMode = InterpolationMode.HighQualityBilinear
            G.DrawImage(Original, 0, 0, ResizedBitmap.Width, ResizedBitmap.Height)
        End Using
        Return ResizedBitmap
    End Function

#End Region

#Region "Register Control"

    Public Sub RegisterControl(Btn As Button, FullSizeImage As Image)

    End Sub

    Public Sub RegisterControl(Lnk As LinkLabel, FullSizeImage As Image)

    End Sub

    Public Sub RegisterControl(Lbl As Label, FullSizeImage As Image)

    End Sub

    Public Sub RegisterControl(Pct As PictureBox, FullSizeImage As Image)

    End Sub

#End Region

#Region "Misc"

    Public Sub CenterParent(Ctrl As Control)
        ' Uses the parent's outer Width and Height, and the Double results round half to even:
        ' parent 301 and control 100 give 100.5, so the left edge is 100. Ctrl must have a Parent.
        Ctrl.Location = New Point((Ctrl.Parent.Width - Ctrl.Width) / 2, (Ctrl.Parent.Height - Ctrl.Height) / 2)
    End Sub

    ''' <summary>
    ''' Fits the form into the primary screen's working area. Oversized dimensions are shrunk and
    ''' pinned to the top or left first, so the later shift back from the bottom or right cannot
    ''' move the form above or left of the area. Example: in a working area of 1920x1040 at 0,0, a
    ''' form 400 high at Top 900 moves to Top 640.
    ''' </summary>
    Public Sub SetFormInScreen(Frm As Form)

        Dim WA As Rectangle = My.Computer.Screen.WorkingArea

        If Frm.Height > WA.Height Then
            Frm.Top = WA.Top
            Frm.Height = WA.Height
        End If

        If Frm.Width > WA.Width Then
            Frm.Left = WA.Left
            Frm.Width = WA.Width
        End If

        If Frm.Bottom > WA.Bottom Then
            Frm.Top = WA.Bottom - Frm.Height
        End If

        If Frm.Right > WA.Right Then
            Frm.Left = WA.Right - Frm.Width
        End If

        ' Catches forms that started above or left of the working area, which the earlier steps do
        ' not move.
        If Frm.Top < WA.Top Then Frm.Top = WA.Top
        If Frm.Left < WA.Left Then Frm.Left = WA.Left

    End Sub

#End Region

End Module
