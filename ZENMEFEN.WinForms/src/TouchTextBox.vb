''' <summary>
''' A TextBox that can limit typed characters and can show or hide an on-screen keyboard as it gains
''' or loses focus. AllowedChars and CustomChars decide the permitted set, which AllowedCharsStr
''' builds lazily and caches. Both setters reset that cache, so the next keystroke rebuilds it. The
''' KeyPress handler drops any character outside the set. The focus overrides call OnScreenKeyboard
''' according to OnScreenKeyboardOption and, in Automatic mode, according to whether a physical
''' keyboard is detected.
''' </summary>
Public Class TouchTextBox
    Inherits TextBox

    ''' <summary>
    ''' Nothing means the set must be rebuilt from AllowedChars and CustomChars on next use.
    ''' </summary>
    Private pAllowedCharsStr As String = Nothing
    Private pAllowedChars As AllowedCharsEnum = AllowedCharsEnum.Alphanumeric
    Private pCustomChars As String = ""

    <System.ComponentModel.DefaultValue(GetType(AllowedCharsEnum), "Alphanumeric")> _
    <System.ComponentModel.Category("Behavior")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Description("Determia i caratteri che è possibile inserire. Se Custom verranno ammessi solo i tasti specificati in CustomChars")> _
    Public Property AllowedChars() As AllowedCharsEnum
        Get
            Return pAllowedChars
        End Get
        Set(ByVal value As AllowedCharsEnum)

            pAllowedChars = value
            pAllowedCharsStr = Nothing

        End Set
    End Property

    <System.ComponentModel.DefaultValue("")> _
    <System.ComponentModel.Category("Behavior")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Description("Se AllowedChars = Custom determina i caratteri che è possibile inserire (oltre a CR e TAB, dipendentemente da AcceptsReturn e AcceptsTab")> _
    Public Property CustomChars() As String
        Get
            Return pCustomChars
        End Get
        Set(ByVal value As String)

            pCustomChars = value

            pAllowedCharsStr = Nothing

        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(OnScreenKeyboardOptionEnum), "Automatic")> _
    <System.ComponentModel.Category("Behavior")> _
    <System.ComponentModel.Browsable(True)> _
       <System.ComponentModel.Description("Determina se mostrare, non mostrare o mostrare in modo automatico la tastiera a schermo. " & _
                                           "In quest'ultimo caso verrà mostrata solo se non rilevata una tastiera fisica collegata." & vbCrLf & _
                                           "     Il tipo di tastiera si può scegliere chiamando preventivamente, in modo comune a tutti i controlli TouchTextBox, ZENMEFEN.WinForms.OnScreenKeyboard.Init(...)")> _
    Public Property OnScreenKeyboardOption() As OnScreenKeyboardOptionEnum = OnScreenKeyboardOptionEnum.Automatic

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)

        MyBase.OnGotFocus(e)

        Select Case OnScreenKeyboardOption
            Case OnScreenKeyboardOptionEnum.Yes

                OnScreenKeyboard.ShowKeyboard(Me)

            Case OnScreenKeyboardOptionEnum.Automatic
                ' In Automatic mode, keyboard detection is checked again on every focus gain. The
                ' on-screen keyboard appears only when no physical keyboard is found.
                If Not ZENMEFEN.Device.HID.IsKeyboardAttached Then

                    OnScreenKeyboard.ShowKeyboard(Me)

                End If


        End Select

    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)

        MyBase.OnLostFocus(e)

        Select Case OnScreenKeyboardOption
            Case OnScreenKeyboardOptionEnum.Yes

                OnScreenKeyboard.HideKeyboard()

            Case OnScreenKeyboardOptionEnum.Automatic
                ' The hide decision repeats the same detection check independently, at the moment
                ' focus is lost.
                If Not ZENMEFEN.Device.HID.IsKeyboardAttached Then

                    OnScreenKeyboard.HideKeyboard()

                End If

        End Select

    End Sub

    ''' <summary>
    ''' Alphanumeric yields an empty set. That set is never consulted, because the KeyPress handler
    ''' skips filtering in that mode.
    ''' </summary>
    Protected ReadOnly Property AllowedCharsStr() As String
        Get

            If pAllowedCharsStr Is Nothing Then

                Select Case AllowedChars

                    Case AllowedCharsEnum.Alphanumeric
                        pAllowedCharsStr = ""
                    Case AllowedCharsEnum.Custom
                        pAllowedCharsStr = CustomChars
                    Case AllowedCharsEnum.DecNumeric
                        pAllowedCharsStr = "0123456789,.-"
                    Case AllowedCharsEnum.IntNumeric
                        pAllowedCharsStr = "0123456789-"

                End Select

            End If

            Return pAllowedCharsStr

        End Get
    End Property

    Private Sub TouchTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        ' Alphanumeric accepts every key. Backspace is always let through so the user can still
        ' delete text in restricted modes.
        If AllowedChars <> ZENMEFEN.WinForms.AllowedCharsEnum.Alphanumeric AndAlso e.KeyChar <> Microsoft.VisualBasic.ChrW(Keys.Back) Then

            ' Enter and Tab pass only when AcceptsReturn or AcceptsTab is set, whether or not they
            ' are in the allowed set.
            If (Not AcceptsReturn AndAlso e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Enter)) OrElse
                (Not AcceptsTab AndAlso e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Tab)) OrElse
                (e.KeyChar <> Microsoft.VisualBasic.ChrW(Keys.Enter) AndAlso e.KeyChar <> Microsoft.VisualBasic.ChrW(Keys.Tab) AndAlso
                 AllowedCharsStr.IndexOf(e.KeyChar) < 0) Then

                ' Marking the event handled stops the character from reaching the text. With
                ' DecNumeric, typing '5' is found in the set and passes, while 'a' gives -1 and is
                ' dropped. Enter is dropped when AcceptsReturn is False.
                e.Handled = True

            End If

        End If

    End Sub

End Class
