' Drives the Windows on-screen keyboard, osk.exe from the system folder, as an OnScreenKeyboard.
' No window handle is kept: every member finds the keyboard's window again by class name, and
' OnShow starts the program and polls for the window when none exists. Visibility comes from the
' window placement. Showing restores the window and, given a control, sizes it to the full screen
' width and moves it to the bottom or top edge away from the control; hiding minimizes it.
Imports System.Diagnostics

Public Class FloatingOnScreenKeyboard
    Inherits OnScreenKeyboard

    ''' <summary>
    ''' Class name given to FindWindow with no title, so whichever window of this class is found
    ''' first is treated as the keyboard.
    ''' </summary>
    Private Const OSKMainClass As String = "OSKMainClass"

    Public Sub New()
        ' Filename is Nothing when osk.exe is missing, so construction fails instead of yielding a
        ' keyboard that cannot be started.
        Filepath = Filename
        If Filepath Is Nothing Then
            Throw New ApplicationException("Il file " & Filepath & " non è stato trovato")
        End If
    End Sub

    Private Sub StartOSK()
        Dim StartWatch As New Stopwatch
        Process.Start(Filepath)
        StartWatch.Start()
        ' Attendo che la finestra sia stata creata (5 secondi di attesa massimi)
        Do While API.FindWindow(OSKMainClass, Nothing) = IntPtr.Zero And StartWatch.ElapsedMilliseconds <= 5000
            Threading.Thread.Sleep(100)
        Loop
        ' Aspetto ancora un po, perche' la tastiera appare solo piu' tardi
        Threading.Thread.Sleep(100)
    End Sub

    Public Shared ReadOnly Property Filename() As String
        Get
            Dim FullName As String = _
                System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "osk.exe")
            If Not System.IO.File.Exists(FullName) Then
                Return Nothing
            Else
                Return FullName
            End If
        End Get
    End Property

    Public Shared ReadOnly Property IsPresent() As Boolean
        Get
            Return Not Filename Is Nothing
        End Get
    End Property

    '
    ' Tastiera visibile?
    '
    Public Overrides Property OnVisible() As Boolean
        Get
            Dim hwnd As IntPtr = API.FindWindow(OSKMainClass, Nothing)
            Dim wp As API.WINDOWPLACEMENT
            If hwnd = IntPtr.Zero Then
                Return False
            ElseIf Not API.GetWindowPlacement(hwnd, wp) Then
                Return False
            Else
                ' Visible means the window is found, its placement is readable and neither the
                ' Minimized nor the Hide bits are set in showCmd; a keyboard minimized by OnHide
                ' therefore reads as not visible.
                Return Not ((wp.showCmd And API.ShowWindowStatus.Minimized) <> 0 OrElse (wp.showCmd And API.ShowWindowStatus.Hide) <> 0)
            End If
        End Get
        Set(ByVal value As Boolean)
            If value AndAlso Not OnVisible Then
                OnShow(Nothing)
            ElseIf Not value AndAlso OnVisible Then
                OnHide()
            End If
        End Set
    End Property

    '
    ' Mostra la tastiera
    '
    Public Overrides Sub OnShow(ByVal Control As System.Windows.Forms.Control)
        Dim hwnd As IntPtr = API.FindWindow(OSKMainClass, Nothing)
        ' Avvio la tastiera virtuale?
        If hwnd = IntPtr.Zero Then
            StartOSK()
            hwnd = API.FindWindow(OSKMainClass, Nothing)
        End If
        Dim wndRect As API.RECT
        ' Avvio riuscito?
        If hwnd <> IntPtr.Zero Then
            ' Ripristino la tastiera, se minimizzata
            If Not API.ShowWindow(hwnd, API.ShowWindowCommands.Restore) AndAlso Not OnVisible Then
                Throw New ZENMEFEN.API.ApiException("Errore mostrando la tastiera")
            End If
            ' Se è specificato il controllo, sposto la tastiera per non coprirlo
            If Not Control Is Nothing Then
                System.Threading.Thread.Sleep(100)
                ' Acquisisco informazioni sulla finestra e sul controllo
                If Not API.GetWindowRect(hwnd, wndRect) Then
                    Throw New ZENMEFEN.API.ApiException("Errore acquisizione posizione tastiera")
                End If
                Dim wndWidth = wndRect.Right - wndRect.Left
                Dim wndHeight = wndRect.Bottom - wndRect.Top
                ' The measured size only rules out an empty window. After this the keyboard is
                ' sized to the full screen width and a third of the screen height, e.g. 1920x360
                ' on a 1920x1080 screen.
                If wndWidth <= 0 OrElse wndHeight <= 0 Then
                    Exit Sub
                End If
                ' Calcolo la posizione del controllo
                Dim ControlPos As Point = Control.PointToScreen(New Point(0, 0))
                Dim ControlRect As New Rectangle(ControlPos, Control.Size)
                Dim ScreenFull As Rectangle = Screen.FromControl(Control).Bounds
                wndWidth = ScreenFull.Width
                wndHeight = CInt(ScreenFull.Height / 3)
                ' DeltaY and DeltaYTop are the space below and above the control minus the
                ' keyboard height. The bottom is chosen when it fits, or when neither fits and it
                ' is less short; otherwise the top is used. E.g. screen 0..1080, keyboard 360,
                ' control 300..900: DeltaY is -180 and DeltaYTop is -60, so the keyboard goes to
                ' the top with height 300 and ends at the control's top.
                Dim DeltaY As Integer
                ' Porto la tastiera fuori dal controllo
                ' Tastiera sotto controllo
                DeltaY = ScreenFull.Bottom - ControlRect.Bottom - wndHeight
                ' Tastiera sopra controllo
                Dim DeltaYTop As Integer = ControlRect.Top - ScreenFull.Top - wndHeight
                ' Decido in base a dove sta la parte visibile di più
                ' oppure verso il basso per default
                If DeltaY > 0 OrElse (DeltaY < 0 AndAlso DeltaYTop < 0 AndAlso DeltaY > DeltaYTop) Then
                    ' Controllo troppo vicino al bordo, riduco la tastiera
                    If DeltaY < 0 Then
                        ' Shrinking by the negative delta makes the keyboard's top edge land
                        ' exactly on the control's bottom.
                        wndHeight = wndHeight + DeltaY
                    End If
                    ' Because wndWidth equals the screen width, X is simply ScreenFull.Left; the
                    ' final False moves the window without requesting a repaint.
                    If Not API.MoveWindow(hwnd, _
                    ScreenFull.Left + ((ScreenFull.Width - wndWidth) \ 2), _
                    ScreenFull.Bottom - wndHeight, _
                    wndWidth, _
                    wndHeight, False) Then
                        Throw New ZENMEFEN.API.ApiException("Errore spostando la tastiera su schermo")
                    End If
                ElseIf DeltaYTop > 0 OrElse (DeltaYTop < 0 AndAlso DeltaY < 0 AndAlso DeltaYTop > DeltaY) Then
                    If DeltaYTop < 0 Then
                        wndHeight = wndHeight + DeltaYTop
                    End If
                    If Not API.MoveWindow(hwnd, _
                    ScreenFull.Left + ((ScreenFull.Width - wndWidth) \ 2), _
                    ScreenFull.Top, _
                    wndWidth, _
                    wndHeight, False) Then
                        Throw New ZENMEFEN.API.ApiException("Errore spostando la tastiera su schermo")
                    End If
                End If
            End If
        End If
    End Sub

    '
    ' Nasconde la tastiera
    '
    Public Overrides Sub OnHide()
        Dim hwnd As IntPtr = API.FindWindow(OSKMainClass, Nothing)
        If hwnd = IntPtr.Zero Then
            Exit Sub
        End If
        ' Minimizing keeps the process running, so the next OnShow restores the window instead of
        ' relaunching the program.
        If Not API.ShowWindow(hwnd, API.ShowWindowCommands.Minimize) Then
            Throw New ZENMEFEN.API.ApiException("Errore minimizzando la tastiera")
        End If
    End Sub

    '
    ' Mostra o nasconde la tastiera
    '
    Public Overrides Sub OnToggle(ByVal Control As System.Windows.Forms.Control)
        If OnVisible Then
            OnHide()
        Else
            OnShow(Control)
        End If
    End Sub
End Class
