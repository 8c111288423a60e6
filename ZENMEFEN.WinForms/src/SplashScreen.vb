' A splash form that fills its labels from the entry assembly's attributes, draws a black border
' and shows progress through SetStatus. FadeIn and FadeOut set a per-tick opacity step, enable
' OpacityTimer and pump messages until the tick handler brings Opacity to 1 or 0. The handler then
' stops the timer, and hides the form after a fade-out.
Imports System.Reflection

Public Class SplashScreen

    ''' <summary>
    ''' Opacity change applied on each timer tick; its sign tells the tick handler whether to fade
    ''' in or out.
    ''' </summary>
    Private DeltaFade As Double

    Private Sub SplashScreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim asm As Assembly = Assembly.GetEntryAssembly
        Dim AttribArray As Object()

        ' Company
        AttribArray = asm.GetCustomAttributes(GetType(AssemblyCompanyAttribute), True)
        If AttribArray.Length > 0 Then
            Dim CompanyAttrib As AssemblyCompanyAttribute = AttribArray(0)
            CompanyLabel.Text = CompanyAttrib.Company
        Else
            CompanyLabel.Text = "Unknown company"
        End If

        ' Product
        AttribArray = asm.GetCustomAttributes(GetType(AssemblyTitleAttribute), True)
        If AttribArray.Length > 0 Then
            Dim ProductAttrib As AssemblyTitleAttribute = AttribArray(0)
            ProductLabel.Text = ProductAttrib.Title
        Else
            ProductLabel.Text = asm.GetName.Name
        End If

        ' Version
        VersionLabel.Text = "Ver. " & SHA.GetAssemblyVersion(asm.Location).ProductVersion.ToString

    End Sub

    ' Bordo nero spesso 3 pixels
    Private BorderPen As Pen
    Private Sub SplashScreen_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        ' The pen is created on the first paint and reused afterwards.
        If BorderPen Is Nothing Then BorderPen = New Pen(Color.Black, 3)
        e.Graphics.DrawRectangle(BorderPen, New Rectangle(0, 0, Me.Width - 1, Me.Height - 1))

    End Sub

    Public Sub SetStatus(ByVal PercentDone As Integer, ByVal Status As String)

        ' Values above Maximum are clamped to it; lower values go straight to ProgressBar.Value.
        If PercentDone <= Me.ProgressBar.Maximum Then
            Me.ProgressBar.Value = PercentDone
        Else
            Me.ProgressBar.Value = Me.ProgressBar.Maximum
        End If

        Me.StatusLabel.Text = Status
        ' Pumping messages lets the label and bar repaint while the caller keeps the UI thread
        ' busy.
        Application.DoEvents()

    End Sub

    Public Sub SetStatus(ByVal PercentDone As Integer)

        If PercentDone <= Me.ProgressBar.Maximum Then
            Me.ProgressBar.Value = PercentDone
        Else
            Me.ProgressBar.Value = Me.ProgressBar.Maximum
        End If

        Application.DoEvents()

    End Sub

    Public Sub FadeOut(ByVal TimeToFadeSec As Single)
        ' Step is the interval as a fraction of the fade time; with a 50 ms interval and 1 s, each
        ' tick subtracts 0.05, taking 20 ticks.
        DeltaFade = -(1 / (TimeToFadeSec / (Me.OpacityTimer.Interval / 1000)))
        Me.OpacityTimer.Enabled = True
        ' Returns only once the tick handler has brought Opacity to 0.
        Do While Me.Opacity > 0
            Application.DoEvents()
        Loop
    End Sub

    Public Sub FadeIn(ByVal TimeToFadeSec As Single)
        Me.Opacity = 0
        Me.Show()
        DeltaFade = 1 / (TimeToFadeSec / (Me.OpacityTimer.Interval / 1000))
        Me.OpacityTimer.Enabled = True
        Do While Me.Opacity < 1
            Application.DoEvents()
        Loop
    End Sub

    Private Sub OpacityTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpacityTimer.Tick

        If DeltaFade > 0 Then
            ' Fade in
            If Me.Opacity + DeltaFade <= 1 Then
                Me.Opacity += DeltaFade
            Else
                Me.OpacityTimer.Enabled = False
                Me.Opacity = 1
            End If
        Else
            ' The last step clamps to exactly 0 so the fade loop's condition is met.
            If Me.Opacity + DeltaFade >= 0 Then
                Me.Opacity += DeltaFade
            Else
                Me.OpacityTimer.Enabled = False
                Me.Opacity = 0
                Me.Hide()
            End If
        End If

    End Sub

End Class
