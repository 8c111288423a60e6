' Shows a touch-sized message box that copies MessageBox's choices of buttons, icon and default
' button. The caller sets the Dlg properties, then calls PrepareDialog with the owner, then
' ShowDialog. PrepareDialog finds the owner's screen and sizes the form from its working area. It
' then calls CalcSizes, CreateButtons, PlaceButtons and PlaceControls in that order, because each
' reads fonts, sizes or buttons set by the one before. Each button keeps its DialogResult in Tag,
' and a click copies it into the form's DialogResult. Dragging the text label scrolls it inside
' its panel.
Partial Class _TouchMessageBox2
    Inherits TouchScreenDialog
    Implements IMessageBox

    Dim pDlgText As String
    Dim pDlgTitle As String

    ''' <summary>
    ''' Gap in pixels kept between the form edge, the icon, the text panel and the buttons.
    ''' </summary>
    Private Const ControlsMargin As Integer = 3

    ''' <summary>
    ''' Set by CalcSizes from the screen width. The other layout steps read these fonts and sizes,
    ''' so CalcSizes must run first.
    ''' </summary>
    Private FontSize As Integer
    Private NormalFontHeight As Integer
    Private BoldFontHeight As Integer
    Private NormalFont As Font
    Private BoldFont As Font
    Private ReducedFont As Font
    ''' <summary>
    ''' CalcSizes sets this to 32 or 96. PrepareDialog picks small icon images only when it equals
    ''' exactly 32.
    ''' </summary>
    Private IconSize As Integer = 32

    ''' <summary>
    ''' CreateButtons rebuilds this array to match DlgButtons. Index 0, 1 and 2 map to Button1,
    ''' Button2 and Button3 of DlgDefaultButton.
    ''' </summary>
    Private Btn() As Button

    ''' <summary>
    ''' Stays Nothing when DlgDefaultButton points past the last button. In that case no
    ''' AcceptButton is set and nothing gets focus on activation.
    ''' </summary>
    Private DefaultButton As Button

    ''' <summary>
    ''' Measures line heights with a sample string, so the heights include ascenders and descenders.
    ''' </summary>
    Private Sub CalcSizes(ByVal G As Graphics, ByVal Owner As IWin32Window)
        Dim currentScreen As Screen
        If (Not Owner Is Nothing) Then
            ' Only an owner that is a Form, or a subclass of Form, can locate its screen. Any
            ' other IWin32Window, or no owner at all, falls back to the primary screen.
            If Owner.GetType.Equals(GetType(System.Windows.Forms.Form)) OrElse Owner.GetType.IsSubclassOf(GetType(System.Windows.Forms.Form)) Then
                currentScreen = Screen.FromControl(CType(Owner, Form))
            Else
                currentScreen = Screen.PrimaryScreen
            End If
        Else : currentScreen = Screen.PrimaryScreen
        End If

        ' For example, a 1366-pixel screen gets 26-point text and 96-pixel icons, and a 700-pixel
        ' screen gets 18 and 96. Below 240 no case matches, so FontSize and IconSize keep their
        ' earlier values.
        Select Case currentScreen.Bounds.Width
            Case Is >= 1024
                FontSize = 26
                IconSize = 96
            Case Is >= 800
                FontSize = 22
                IconSize = 96
            Case Is >= 640
                FontSize = 18
                IconSize = 96
            Case Is >= 320
                FontSize = 12
                IconSize = 32
            Case Is >= 240
                FontSize = 10
                IconSize = 32
        End Select

        NormalFont = New Font(Me.Font.FontFamily.Name, FontSize, FontStyle.Regular)
        BoldFont = New Font(Me.Font.FontFamily.Name, FontSize, FontStyle.Bold)
        ' Three quarters of the normal size, so 26 gives 19.5 points.
        ReducedFont = New Font(Me.Font.FontFamily.Name, CSng(FontSize * 3 / 4), FontStyle.Regular)

        ' The Single height is rounded when it is stored in an Integer.
        NormalFontHeight = G.MeasureString("gWl^_", NormalFont).Height
        BoldFontHeight = G.MeasureString("gWl^_", BoldFont).Height

        TitleFont = BoldFont
        ' The title is 1.2 times the bold line height, so a 40-pixel line gives 48.
        TitleHeight = BoldFontHeight * 1.2

    End Sub

    ''' <summary>
    ''' Places the icon column at the margin and the text panel to its right. It then sets the label
    ''' height from its wrapped text.
    ''' </summary>
    Private Sub PlaceControls(ByVal G As Graphics)

        IconPictureBox.Top = ControlsMargin
        IconPictureBox.Width = IconSize + ControlsMargin

        TextLabel.Font = NormalFont

        TextPanel.Left = IconPictureBox.Right + ControlsMargin
        TextPanel.Width = ClientSize.Width - TextPanel.Left - ControlsMargin
        TextPanel.Top = ControlsMargin

        ' The wrap width is the label width minus its padding and 8 more pixels. The measured
        ' height therefore matches the text as wrapped at that width.
        Dim SZ As SizeF = G.MeasureString(TextLabel.Text, TextLabel.Font, TextLabel.Width - TextLabel.Padding.Left - TextLabel.Padding.Right - 8)

        ' Text shorter than the icon takes the icon height. Otherwise the height is the text
        ' height plus 18 pixels. With a 96-pixel icon, 60 pixels of text gives 96 and 150 gives
        ' 168.
        TextLabel.Height = If(IconSize > SZ.Height, IconSize, SZ.Height + 2 * 4 + 10)

    End Sub

    ''' <summary>
    ''' Builds one button per choice in DlgButtons, with its result in Tag. Where a cancelling
    ''' button exists, it becomes CancelButton, so Esc clicks it. OK alone has none.
    ''' </summary>
    Private Sub CreateButtons(ByVal G As Graphics, ByVal Owner As IWin32Window)
        Dim Spunta, Forbidden, Spunta2, Cancel, Refresh, Spunta3 As Image

        Dim BtnHeight As Integer = ButtonsHeight(Owner)
        ' Image size follows button height: above 54 uses 48-pixel images, above 38 uses 32, and
        ' above 22 uses 16. For example, a height of 64 gives 48-pixel images and 40 gives 32.
        If BtnHeight > 54 Then
            Spunta = My.Resources.Spunta48
            Forbidden = My.Resources.Forbidden48
            Spunta2 = My.Resources.Spunta48
            Cancel = My.Resources.Cancel48
            Refresh = My.Resources.Refresh48
            Spunta3 = My.Resources.Spunta48
        ElseIf BtnHeight > 38 Then
            Spunta = My.Resources.Spunta32
            Forbidden = My.Resources.Forbidden32
            Spunta2 = My.Resources.Spunta32
            Cancel = My.Resources.Cancel32
            Refresh = My.Resources.Refresh32
            Spunta3 = My.Resources.Spunta32
        ElseIf BtnHeight > 22 Then
            Spunta = My.Resources.Spunta16
            Forbidden = My.Resources.Forbidden16
            Spunta2 = My.Resources.Spunta16
            Cancel = My.Resources.Cancel16
            Refresh = My.Resources.Refresh16
            Spunta3 = My.Resources.Spunta16
        Else
            ' At 22 pixels or less the buttons get no images, so SetButtonProperties only centres
            ' their text.
            Spunta = Nothing
            Forbidden = Nothing
            Spunta2 = Nothing
            Cancel = Nothing
        End If

        Dim Btn1 As Button
        Select Case DlgButtons
            Case MessageBoxButtons.AbortRetryIgnore
                Btn = New Button() {New Button, New Button, New Button}
                Btn1 = Btn(0) : Btn1.Text = "Annulla" : Btn1.Tag = DialogResult.Abort : Btn1.Image = Forbidden : Me.CancelButton = Btn1
                Btn1 = Btn(1) : Btn1.Text = "Riprova" : Btn1.Tag = DialogResult.Retry
                Btn1 = Btn(2) : Btn1.Text = "Ignora" : Btn1.Tag = DialogResult.Ignore
            Case MessageBoxButtons.OK
                Btn = New Button() {New Button}
                Btn1 = Btn(0) : Btn1.Text = "OK" : Btn1.Tag = DialogResult.OK : Btn1.Image = Spunta
            Case MessageBoxButtons.OKCancel
                Btn = New Button() {New Button, New Button}
                Btn1 = Btn(0) : Btn1.Text = "OK" : Btn1.Tag = DialogResult.OK : Btn1.Image = Spunta
                Btn1 = Btn(1) : Btn1.Text = "Annulla" : Btn1.Tag = DialogResult.Cancel : Btn1.Image = Forbidden : Me.CancelButton = Btn1
            Case MessageBoxButtons.RetryCancel
                Btn = New Button() {New Button, New Button}
                Btn1 = Btn(0) : Btn1.Text = "Riprova" : Btn1.Tag = DialogResult.Retry
                Btn1 = Btn(1) : Btn1.Text = "Annulla" : Btn1.Tag = DialogResult.Cancel : Btn1.Image = Forbidden : Me.CancelButton = Btn1
            Case MessageBoxButtons.YesNo
                Btn = New Button() {New Button, New Button}
                Btn1 = Btn(0) : Btn1.Text = "Si" : Btn1.Tag = DialogResult.Yes : Btn1.Image = Spunta2
                Btn1 = Btn(1) : Btn1.Text = "No" : Btn1.Tag = DialogResult.No : Btn1.Image = Cancel : Me.CancelButton = Btn1
            Case MessageBoxButtons.YesNoCancel
                Btn = New Button() {New Button, New Button, New Button}
                Btn1 = Btn(0) : Btn1.Text = "Si" : Btn1.Tag = DialogResult.Yes : Btn1.Image = Spunta2
                Btn1 = Btn(1) : Btn1.Text = "No" : Btn1.Tag = DialogResult.No : Btn1.Image = Cancel
                Btn1 = Btn(2) : Btn1.Text = "Annulla" : Btn1.Tag = DialogResult.Cancel : Btn1.Image = Forbidden : Me.CancelButton = Btn1
            Case Else
                ' An unknown button set throws before any button is added to the form.
                Throw New ApplicationException("Pulsanti dialog box non previsti")
        End Select

        ' This step only aligns image and text. Size, font, position and the click handler come
        ' later in PlaceButtons.
        For Each btnTmp As Button In Btn
            SetButtonProperties(btnTmp)
        Next

    End Sub

    Private Sub SetButtonProperties(ByVal Btn As Button)
        With Btn
            If Not .Image Is Nothing Then
                .ImageAlign = ContentAlignment.MiddleRight
                .TextAlign = ContentAlignment.MiddleCenter
                .TextImageRelation = TextImageRelation.ImageBeforeText
            Else
                .TextAlign = ContentAlignment.MiddleCenter
            End If
        End With
    End Sub

    ''' <summary>
    ''' Cached button height, where 0 means not computed yet. After the first computation every read
    ''' returns the cache, whatever owner is passed.
    ''' </summary>
    Private pButtonHeight As Integer = 0
    ''' <summary>
    ''' The result is the larger of two values: the measured text line plus padding, and a minimum
    ''' chosen from the screen width.
    ''' </summary>
    Private ReadOnly Property ButtonsHeight(ByVal Owner As IWin32Window) As Integer
        Get
            If pButtonHeight > 0 Then Return pButtonHeight

            Dim currentScreen As Screen
            If (Not Owner Is Nothing) Then
                If Owner.GetType.Equals(GetType(System.Windows.Forms.Form)) OrElse Owner.GetType.IsSubclassOf(GetType(System.Windows.Forms.Form)) Then
                    currentScreen = Screen.FromControl(CType(Owner, Form))
                Else
                    currentScreen = Screen.PrimaryScreen
                End If
            Else : currentScreen = Screen.PrimaryScreen
            End If

            Dim G As Graphics = Me.CreateGraphics
            Try
                ' Uses FontSize from CalcSizes, so the first read must come after CalcSizes.
                ' PrepareDialog keeps that order through CreateButtons.
                Using MeasureFont As New Font(Me.Font.FontFamily.Name, FontSize, FontStyle.Regular)
                    ' Padding is 16 on screens wider than 240 pixels, otherwise 8. For example,
                    ' 39.4 plus 16 rounds to 55.
                    pButtonHeight = G.MeasureString("AaWg", MeasureFont).Height + IIf(currentScreen.Bounds.Width > 240, 16, 8)
                End Using
            Finally
                G.Dispose()
            End Try
            Dim h As Integer
            ' A 1280-pixel screen has a minimum of 128, so a measured 55 becomes 128. An 800-pixel
            ' screen has 72. Below 240, h stays 0 and the measured height stands.
            Select Case currentScreen.Bounds.Width
                Case Is >= 1200 : h = 128
                Case Is >= 1024 : h = 96
                Case Is >= 768 : h = 72
                Case Is >= 600 : h = 64
                Case Is >= 480 : h = 52
                Case Is >= 320 : h = 40
                Case Is >= 240 : h = 24
            End Select
            If h > pButtonHeight Then pButtonHeight = h
            Return pButtonHeight
        End Get
    End Property

    ''' <summary>
    ''' Splits the client width into equal columns, one button per column, each sitting the margin
    ''' above the bottom edge.
    ''' </summary>
    Private Sub PlaceButtons(ByVal G As Graphics, ByVal Owner As IWin32Window)
        Dim ScrW As Integer = ClientSize.Width - ControlsMargin
        ' For example, a client width of 803 gives ScrW 800. With two buttons, BtnW is (800 - 6) /
        ' 2 = 397, and the lefts are 3 and 403.
        Dim BtnW As Integer = (ScrW - ControlsMargin * Btn.Length) / Btn.Length

        'Posiziono e dimensiono i pulsanti
        For ixBtn As Integer = 0 To Btn.Length - 1
            Btn(ixBtn).Left = ControlsMargin + (ixBtn * (ScrW / Btn.Length))
            Btn(ixBtn).Height = ButtonsHeight(Owner)
            Btn(ixBtn).Width = BtnW
            Btn(ixBtn).Top = ClientRectangle.Height - Btn(ixBtn).Height - ControlsMargin
            Btn(ixBtn).Font = New Font(Me.Font.FontFamily.Name, FontSize, FontStyle.Bold)
            ' Bottom-only anchoring keeps the buttons at the same distance from the bottom edge
            ' when PrepareDialog later makes the form shorter.
            Btn(ixBtn).Anchor = AnchorStyles.Bottom
            Me.Controls.Add(Btn(ixBtn))
            AddHandler Btn(ixBtn).Click, AddressOf DialogButtonClick
        Next

    End Sub

    ''' <summary>
    ''' Must run after the Dlg properties are set and before ShowDialog. Buttons need FontSize for
    ''' their height, and the text area's height depends on the buttons below it.
    ''' </summary>
    Friend Sub PrepareDialog(ByVal Owner As IWin32Window)

        Dim currentScreen As Screen
        If (Not Owner Is Nothing) Then
            If Owner.GetType.Equals(GetType(System.Windows.Forms.Form)) OrElse Owner.GetType.IsSubclassOf(GetType(System.Windows.Forms.Form)) Then
                currentScreen = Screen.FromControl(CType(Owner, Form))
            Else
                currentScreen = Screen.PrimaryScreen
            End If
        Else : currentScreen = Screen.PrimaryScreen
        End If

        Dim G As Graphics = Me.CreateGraphics
        Try
            Me.Text = DlgTitle
            TextLabel.Text = DlgText

            ' Screens at least 320 pixels wide get 80% by 70% of the working area. Narrower
            ' screens get 85% by 95% in landscape or 95% by 70% in portrait. A 1920 by 1040 area
            ' gives 1536 by 728.
            If currentScreen.Bounds.Width >= 320 Then
                Me.Width = currentScreen.WorkingArea.Width * 80 / 100
                Me.Height = currentScreen.WorkingArea.Height * 70 / 100
            Else
                If currentScreen.Bounds.Width > currentScreen.Bounds.Height Then
                    Me.Width = currentScreen.WorkingArea.Width * 85 / 100
                    Me.Height = currentScreen.WorkingArea.Height * 95 / 100
                Else
                    Me.Width = currentScreen.WorkingArea.Width * 95 / 100
                    Me.Height = currentScreen.WorkingArea.Height * 70 / 100
                End If
            End If


            CalcSizes(G, Owner)
            CreateButtons(G, Owner)
            PlaceButtons(G, Owner)
            PlaceControls(G)

            ' The needed height is the border size plus the panel top, the label bottom, the
            ' button height and 6. The form only ever shrinks to it. For example, 39 + 3 + 168 +
            ' 128 + 6 = 344, which is less than 728, so the form shrinks.
            Dim NewHeight As Integer = Me.Height - ClientSize.Height + TextPanel.Top + TextLabel.Bottom + ButtonsHeight(Owner) + 2 * 3
            If NewHeight < Me.Height Then Me.Height = NewHeight
            ' The panel fills the space above the buttons, less 9 pixels of margin. Its Resize
            ' handler then makes the icon match its height.
            TextPanel.Height = ClientSize.Height - ButtonsHeight(Owner) - 9

            ' Any icon other than these four leaves the picture empty.
            Select Case DlgIcon
                Case MessageBoxIcon.Information
                    If IconSize = 32 Then
                        IconPictureBox.Image = My.Resources.Info32
                    Else : IconPictureBox.Image = My.Resources.Info96
                    End If
                Case MessageBoxIcon.Exclamation
                    If IconSize = 32 Then
                        IconPictureBox.Image = My.Resources.Exclamation32
                    Else : IconPictureBox.Image = My.Resources.Exclamation96
                    End If
                Case MessageBoxIcon.Error
                    If IconSize = 32 Then
                        IconPictureBox.Image = My.Resources.Critical32
                    Else : IconPictureBox.Image = My.Resources.Critical96
                    End If
                Case MessageBoxIcon.Question
                    If IconSize = 32 Then
                        IconPictureBox.Image = My.Resources.Question32
                    Else : IconPictureBox.Image = My.Resources.Question96
                    End If
            End Select

            ' Centres the form in the working area. For example, a 1920-pixel area and a
            ' 1536-pixel form give a left of 192.
            Me.Location = New Drawing.Point(currentScreen.WorkingArea.Left + (currentScreen.WorkingArea.Width - Me.Width) / 2, currentScreen.WorkingArea.Top + (currentScreen.WorkingArea.Height - Me.Height) / 2)

            Select Case DlgDefaultButton
                Case MessageBoxDefaultButton.Button1 : If Btn.Length > 0 Then DefaultButton = Btn(0)
                Case MessageBoxDefaultButton.Button2 : If Btn.Length > 1 Then DefaultButton = Btn(1)
                Case MessageBoxDefaultButton.Button3 : If Btn.Length > 2 Then DefaultButton = Btn(2)
            End Select
            Me.AcceptButton = DefaultButton

        Finally
            G.Dispose()
        End Try

    End Sub

    Private Sub IMessageBox_PrepareDialog(Owner As System.Windows.Forms.IWin32Window) Implements IMessageBox.PrepareDialog
        Me.PrepareDialog(Owner)
    End Sub

    ''' <summary>
    ''' Tag holds the DialogResult as an Object, which is converted back here. Setting DialogResult
    ''' ends the modal ShowDialog.
    ''' </summary>
    Private Sub DialogButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.DialogResult = CType(sender, Button).Tag
    End Sub

    Private Sub _TouchMessageBox2_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Focus only works once the form is shown, so it is set here and not in PrepareDialog.
        If Not DefaultButton Is Nothing Then DefaultButton.Focus()
    End Sub

    Private Sub TextPanel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextPanel.MouseMove
        Beep()
    End Sub

    Private Sub TextPanel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextPanel.Resize
        ' Keeps the icon column exactly as tall as the text panel.
        IconPictureBox.Height = TextPanel.Height
    End Sub

    Dim pDlgButtons As MessageBoxButtons
    Public Property DlgButtons As MessageBoxButtons Implements IMessageBox.DlgButtons
        Get
            Return pDlgButtons
        End Get
        Set(value As MessageBoxButtons)
            pDlgButtons = value
        End Set
    End Property

    Dim pDlgDefaultButton As MessageBoxDefaultButton
    Public Property DlgDefaultButton As MessageBoxDefaultButton Implements IMessageBox.DlgDefaultButton
        Get
            Return pDlgDefaultButton
        End Get
        Set(value As MessageBoxDefaultButton)
            pDlgDefaultButton = value
        End Set
    End Property

    Dim pDlgIcon As MessageBoxIcon
    Public Property DlgIcon As MessageBoxIcon Implements IMessageBox.DlgIcon
        Get
            Return pDlgIcon
        End Get
        Set(value As MessageBoxIcon)
            pDlgIcon = value
        End Set
    End Property

    Public Property DlgText As String Implements IMessageBox.DlgText
        Get
            Return pDlgText
        End Get
        Set(value As String)
            pDlgText = value
        End Set
    End Property

    Public Property DlgTitle As String Implements IMessageBox.DlgTitle
        Get
            Return pDlgTitle
        End Get
        Set(value As String)
            pDlgTitle = value
        End Set
    End Property

    Public Overloads Overrides Function ShowDialog() As DialogResult Implements IMessageBox.ShowDialog
        Return MyBase.ShowDialog()
    End Function

    Public Overloads Overrides Function ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window) As DialogResult Implements IMessageBox.ShowDialog
        Return MyBase.ShowDialog(owner)
    End Function

    Public Overloads Sub Dispose() Implements IMessageBox.Dispose
        ' Forwards the interface call to the form's own Dispose(Boolean).
        Dispose(True)
    End Sub

    Private Sub TextLabel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextLabel.MouseDown
        ' A drag only starts when the label is taller than the panel showing it.
        If TextLabel.Height > TextPanel.Height Then
            TextScrolling = True
        End If
    End Sub

    Dim TextScrolling As Boolean = False
    ''' <summary>
    ''' Point.Empty between drags means there is no previous position yet.
    ''' </summary>
    Dim LastScrollLocation As Point = Point.Empty

    Private Sub TextLabel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextLabel.MouseMove
        ' Moves the label by the vertical change in the screen mouse position. The first move
        ' after MouseDown only records the position. Moving from Y 500 to 470 raises the label 30
        ' pixels.
        If TextScrolling Then
            If LastScrollLocation <> Point.Empty Then
                With TextLabel
                    .Top += Windows.Forms.Control.MousePosition.Y - LastScrollLocation.Y
                End With
            End If
            LastScrollLocation = Windows.Forms.Control.MousePosition
        End If
    End Sub

    Private Sub TextLabel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextLabel.MouseUp
        ' Ends the drag and snaps the label back into range. For example, with a 300-pixel panel
        ' and a 500-pixel label at top -250, the bottom is at 250, which is less than 300, so the
        ' top becomes -200. A top above 0 returns to 0.
        TextScrolling = False
        LastScrollLocation = Point.Empty
        If TextLabel.Bottom < TextPanel.Height Then
            TextLabel.Top = TextPanel.Height - TextLabel.Height
        Else : If TextLabel.Top > 0 Then TextLabel.Top = 0
        End If
    End Sub

End Class
