' A touch-oriented dialog on TouchScreenDialog that asks for one line of text. The caller sets the
' prompt, title, options and starting text, then calls PrepareDialog with the owner before showing
' it. PrepareDialog applies the password and upper-case options and sizes the form to the owner's
' screen. Through CalcSizes and ButtonsHeight it then picks fonts, button height and icons before
' placing the form. Once shown, the first activation starts a timer that selects and focuses the
' text, keystrokes are filtered for the numeric options, and OK or Cancel sets DialogResult.
Imports System.ComponentModel
Imports System.Globalization

Friend Class _TouchInputBox
  Inherits ZENMEFEN.WinForms.TouchScreenDialog
  Implements IInputBox2

  ''' <summary>
  ''' Gap in pixels below the prompt and between the buttons and the bottom client edge.
  ''' </summary>
  Private Const ControlsMargin As Integer = 3
  ''' <summary>
  ''' Flags combined from InputBox2Options, tested one bit at a time with And.
  ''' </summary>
  Private pDlgOptions As InputBox2Options
  ''' <summary>
  ''' Cached button height; zero or less means not yet computed, so ButtonsHeight measures it on
  ''' first use.
  ''' </summary>
  Private pButtonHeight As Integer = Nothing
  ''' <summary>
  ''' Set by CalcSizes from the screen width and also read by ButtonsHeight, so CalcSizes must
  ''' assign it before the first ButtonsHeight call.
  ''' </summary>
  Private FontSize As Integer
  Private NormalFontHeight As Integer
  Private BoldFontHeight As Integer
  Private NormalFont As Font
  Private BoldFont As Font
  Private ReducedFont As Font

  Private Sub _TouchInputBox_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
    ' Static keeps the flag across calls, so the timer starts only on the first activation and
    ' later reactivations leave the user's selection alone.
    Static FirstCall As Boolean = True

    'Avvia il timer per il posizionamento del cursore
    If FirstCall Then
      TextBoxActivateTimer.Enabled = True
    End If
    FirstCall = False
  End Sub
  Public Property DlgOptions() As InputBox2Options Implements IInputBox2.DlgOptions
    Get
      Return pDlgOptions
    End Get
    Set(ByVal value As InputBox2Options)
      pDlgOptions = value
    End Set
  End Property
  Public Property DlgPrompt As String Implements IInputBox2.DlgPrompt
    Get
      Return PromptLabel.Text
    End Get
    Set(ByVal value As String)
      PromptLabel.Text = value
    End Set
  End Property
  Public Property DlgTitle As String Implements IInputBox2.DlgTitle
    Get
      ' Maps to the form caption.
      Return Text
    End Get
    Set(ByVal value As String)
      Text = value
    End Set
  End Property
  Public Property DlgResult As String Implements IInputBox2.DlgResult
    Get
      ' Text set here before showing is selected by the activation timer, so typing replaces it.
      Return TextBox.Text
    End Get
    Set(ByVal value As String)
      TextBox.Text = value
    End Set
  End Property

  Public Sub PrepareDialog(ByVal Owner As System.Windows.Forms.IWin32Window) Implements IInputBox2.PrepareDialog
    ' Bitwise test that is true when the Password bit is set, whatever else is combined; for
    ' example, Password Or UpperCase is 9, and 9 And 1 gives 1.
    If (pDlgOptions And InputBox2Options.Password) <> InputBox2Options.None Then
      TextBox.UseSystemPasswordChar = True
    End If
    If (pDlgOptions And InputBox2Options.UpperCase) <> InputBox2Options.None Then
      TextBox.CharacterCasing = CharacterCasing.Upper
    End If

    'La dimensione è almeno pari all'80% dello schermo se lo schermo non è troppo piccolo
    Dim Scr As Screen
    ' Only a Form owner is used to find a screen; any other IWin32Window owner, or none, falls
    ' back to the primary screen.
    If Owner IsNot Nothing AndAlso (Owner.GetType Is GetType(Form) OrElse Owner.GetType.IsSubclassOf(GetType(Form))) Then
      Scr = Screen.FromControl(CType(Owner, Form))
    Else
      Scr = Screen.PrimaryScreen
    End If
    ' Screens at least 320 pixels wide get 80% of the working-area width, and narrower ones get
    ' 85% in landscape or 95% in portrait; for example, a 1920-wide screen and working area give
    ' 1536.
    If Scr.Bounds.Width >= 320 Then
      Me.Width = Scr.WorkingArea.Width * 0.8
    ElseIf Scr.Bounds.Width > Scr.Bounds.Height Then
      Me.Width = Scr.WorkingArea.Width * 0.85
    Else
      Me.Width = Scr.WorkingArea.Width * 0.95
    End If

    ' A temporary Graphics lets CalcSizes measure text before the form is shown, and Finally
    ' disposes it even if measuring throws.
    Dim G As Graphics = Me.CreateGraphics
    Try
      CalcSizes(G, Owner)
    Finally
      G.Dispose()
    End Try

    ' Centres the form horizontally and puts it a third of the way down the free vertical space;
    ' for example, a working area 1040 high and a form 440 high put the top 200 below the
    ' working-area top.
    Me.Location = New System.Drawing.Point(Scr.WorkingArea.Left + CInt((Scr.WorkingArea.Width - Me.Width) / 2), Scr.WorkingArea.Top + CInt((Scr.WorkingArea.Height - Me.Height) / 3))
  End Sub

  ''' <summary>
  ''' Satisfies the interface by passing straight through to the base dialog.
  ''' </summary>
  Public Overrides Function ShowDialog() As System.Windows.Forms.DialogResult Implements ZENMEFEN.WinForms.IInputBox2.ShowDialog
    Return MyBase.ShowDialog()
  End Function

  Public Overrides Function ShowDialog(Owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult Implements ZENMEFEN.WinForms.IInputBox2.ShowDialog
    Return MyBase.ShowDialog(Owner)
  End Function

  ''' <summary>
  ''' Gives the interface a parameterless Dispose that runs the form's full Dispose(True).
  ''' </summary>
  Public Overloads Sub Dispose() Implements IInputBox2.Dispose
    Me.Dispose(True)
  End Sub

  ''' <summary>
  ''' Lays the dialog out for the owner's screen. It picks the font size from the screen width and
  ''' sizes the title from the bold font. It pins the buttons to the bottom, fits the prompt to its
  ''' wrapped text, places the text box below it, and finally grows the client height to fit.
  ''' </summary>
  Private Sub CalcSizes(ByVal G As Graphics, ByVal Owner As IWin32Window)
    Dim Scr As Screen
    If Owner IsNot Nothing AndAlso (Owner.GetType Is GetType(Form) OrElse Owner.GetType.IsSubclassOf(GetType(Form))) Then
      Scr = Screen.FromControl(CType(Owner, Form))
    Else
      Scr = Screen.PrimaryScreen
    End If
    With Scr.Bounds
      ' Font size in points steps down with screen width; for example, a width of 800 to 1023
      ' gives 22.
      If .Width >= 1024 Then
        FontSize = 26
      ElseIf .Width >= 800 Then
        FontSize = 22
      ElseIf .Width >= 640 Then
        FontSize = 18
      ElseIf .Width >= 320 Then
        FontSize = 12
      ElseIf .Width >= 240 Then
        FontSize = 10
      End If
    End With
    NormalFont = New Font(Me.Font.FontFamily.Name, FontSize, FontStyle.Regular)
    BoldFont = New Font(Me.Font.FontFamily.Name, FontSize, FontStyle.Bold)
    ' The sample mixes tall, descending and symbol glyphs, so the measured height covers a full
    ' line.
    NormalFontHeight = CInt(G.MeasureString("gWl^_", NormalFont).Height)
    BoldFontHeight = CInt(G.MeasureString("gWl^_", BoldFont).Height)

    TitleFont = BoldFont
    ' The title area is 20% taller than the bold text; for example, a bold height of 40 gives 48.
    TitleHeight = CInt(BoldFontHeight * 1.2)

    OKBtn.Height = Me.ButtonsHeight(Owner)
    CancelBtn.Height = Me.ButtonsHeight(Owner)
    ' Buttons sit ControlsMargin above the current client bottom, and all three share this top.
    OKBtn.Top = Me.ClientSize.Height - OKBtn.Height - ControlsMargin
    CancelBtn.Top = OKBtn.Top
    OnScreenKeyboardButton.Top = OKBtn.Top
    OnScreenKeyboardButton.Height = Me.ButtonsHeight(Owner)
    ' The keyboard button is square.
    OnScreenKeyboardButton.Width = OnScreenKeyboardButton.Height
    ' The image set follows the button height: over 54 takes the 48 images, over 38 the 32 images
    ' and over 22 the 16 images, otherwise none; for example, a height of 52 takes the 32 images.
    If Me.ButtonsHeight(Owner) > 54 Then
      OKBtn.Image = My.Resources.Spunta48
      CancelBtn.Image = My.Resources.Cancel48
      OnScreenKeyboardButton.Image = My.Resources.Keyboard48
    ElseIf Me.ButtonsHeight(Owner) > 38 Then
      OKBtn.Image = My.Resources.Spunta32
      CancelBtn.Image = My.Resources.Cancel32
      OnScreenKeyboardButton.Image = My.Resources.Keyboard32
    ElseIf Me.ButtonsHeight(Owner) > 22 Then
      OKBtn.Image = My.Resources.Spunta16
      CancelBtn.Image = My.Resources.Cancel16
      OnScreenKeyboardButton.Image = My.Resources.Keyboard16
    Else
      OKBtn.Image = Nothing
      CancelBtn.Image = Nothing
      OnScreenKeyboardButton.Image = Nothing
    End If

    PromptLabel.Font = NormalFont
    ' The height is the prompt's wrapped height at the label's inner width less 8, plus vertical
    ' padding and 18 pixels, so multi-line prompts are shown in full.
    PromptLabel.Height = G.MeasureString(PromptLabel.Text, PromptLabel.Font, PromptLabel.Width - PromptLabel.Padding.Left - PromptLabel.Padding.Right - 8).Height + PromptLabel.Padding.Top + PromptLabel.Padding.Bottom + 8 + 10

    TextBox.Font = NormalFont
    TextBox.Top = PromptLabel.Bottom + ControlsMargin
    ' Client height ends one button height plus 6 below the text box; pButtonHeight was filled by
    ' the ButtonsHeight calls above.
    Me.ClientSize = New Size(ClientSize.Width, TextBox.Bottom + 6 + pButtonHeight)
  End Sub
  ''' <summary>
  ''' Computes the button height once and caches it: the larger of the measured text height plus
  ''' padding and a minimum chosen by screen height. Later calls return the cache whatever owner is
  ''' passed.
  ''' </summary>
  Private ReadOnly Property ButtonsHeight(ByVal Owner As IWin32Window) As Integer
    Get
      If pButtonHeight <= 0 Then
        Dim h As Integer, win32Way As Integer

        Dim Scr As Screen
        If Owner IsNot Nothing AndAlso (Owner.GetType Is GetType(Form) OrElse Owner.GetType.IsSubclassOf(GetType(Form))) Then
          Scr = Screen.FromControl(CType(Owner, Form))
        Else
          Scr = Screen.PrimaryScreen
        End If
        h = Scr.Bounds.Height

        Dim G As Graphics = Me.CreateGraphics
        Try
          ' Measures with FontSize, so CalcSizes must have set it first; padding is 16 pixels on
          ' screens wider than 240, otherwise 8.
          Using MeasureFont As New Font(Me.Font.FontFamily.Name, FontSize, FontStyle.Regular)
            pButtonHeight = CInt(G.MeasureString("AaWg", MeasureFont).Height + IIf(Scr.Bounds.Width > 240, 16, 8))
          End Using
        Finally
          G.Dispose()
        End Try

        ' Minimum by screen height, for example 72 for heights of 768 to 1023; under 240 it stays
        ' 0, so only the measured height counts.
        If h >= 1200 Then
          win32Way = 128
        ElseIf h >= 1024 Then
          win32Way = 96
        ElseIf h >= 768 Then
          win32Way = 72
        ElseIf h >= 600 Then
          win32Way = 64
        ElseIf h >= 480 Then
          win32Way = 52
        ElseIf h >= 320 Then
          win32Way = 40
        ElseIf h >= 240 Then
          win32Way = 24
        End If
        ' For example, a measured 50 on a screen 1080 high gives 96, because the minimum wins.
        If win32Way > pButtonHeight Then pButtonHeight = win32Way

        ButtonsHeight = pButtonHeight
      Else
        ButtonsHeight = pButtonHeight
      End If
    End Get
  End Property
  Private Sub OKBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OKBtn.Click
    ' Moving focus off the text box first raises its leave events; the sleep and DoEvents let
    ' pending messages run before setting DialogResult closes the modal form.
    OKBtn.Focus()
    Threading.Thread.Sleep(100)
    Application.DoEvents()
    Me.DialogResult = Windows.Forms.DialogResult.OK
  End Sub
  Private Sub OnScreenKeyboardButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OnScreenKeyboardButton.Click
    ' The text box takes focus so keys from the toggled keyboard land in it.
    TextBox.Focus()
    OnScreenKeyboard.ToggleKeyboard(TextBox)
  End Sub
  Private Sub CancelBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
    ' Same focus, pause and message pumping as OK before closing with Cancel.
    CancelBtn.Focus()
    Threading.Thread.Sleep(100)
    Application.DoEvents()
    Me.DialogResult = Windows.Forms.DialogResult.Cancel
  End Sub
  Private Sub _TouchInputBox_Load(sender As Object, e As EventArgs) Handles Me.Load
    ' Hidden when OnScreenKeyboard.Keyboard is Nothing.
    OnScreenKeyboardButton.Visible = (OnScreenKeyboard.Keyboard IsNot Nothing)
  End Sub
  Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox.KeyPress
    ' Static caches the culture's decimal separator on first use for all later key presses.
    Static LocalDecimalSeparator As String = Nothing

    ' OnlyIntNumbers wins when both numeric flags are set, and with neither flag every key is
    ' accepted.
    If (pDlgOptions And InputBox2Options.OnlyIntNumbers) <> InputBox2Options.None Then
      ' Only digits and backspace (Chr 8) pass; any other character, including minus and
      ' separators, is swallowed with a beep.
      If (e.KeyChar < "0"c OrElse e.KeyChar > "9"c) AndAlso e.KeyChar <> Chr(8) Then
        e.Handled = True
        Beep()
      End If
    ElseIf (pDlgOptions And InputBox2Options.OnlyDecNumbers) <> InputBox2Options.None Then
      If LocalDecimalSeparator Is Nothing Then LocalDecimalSeparator = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
      If e.KeyChar < "0"c OrElse e.KeyChar > "9"c Then
        ' A non-digit passes only if it equals the separator or is backspace; for example, with a
        ' comma separator, a typed period is rejected.
        If e.KeyChar <> LocalDecimalSeparator AndAlso e.KeyChar <> Chr(8) Then
          e.Handled = True
          Beep()
        End If
      End If
    End If
  End Sub
  Private Sub TextBoxActivateTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxActivateTimer.Tick
    ' Disabled first so the selection and focus happen only once.
    TextBoxActivateTimer.Enabled = False

    'Seleziona il contenuto della textbox ed imposta il focus sulla textbox
    TextBox.SelectAll()
    TextBox.Focus()
  End Sub
  ''' <summary>
  ''' Re-centres the form on the screen now holding it, with the same one-third vertical rule as
  ''' PrepareDialog, whenever the base dialog reports a working-area change.
  ''' </summary>
  Private Sub _TouchInputBox_WorkingAreaChange(sender As Object, e As ZENMEFEN.WinForms.TouchScreenDialog.WorkingAreaChangeEventArgs) Handles Me.WorkingAreaChange
    Dim Scr As Screen = Screen.FromControl(Me)

    Me.Location = New System.Drawing.Point(Scr.WorkingArea.Left + CInt((Scr.WorkingArea.Width - Me.Width) / 2), Scr.WorkingArea.Top + CInt((Scr.WorkingArea.Height - Me.Height) / 3))

    Scr = Nothing
  End Sub
End Class
