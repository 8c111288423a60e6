''' <summary>
''' A progress bar that times the work it shows and estimates how long is left. Setting Running
''' starts or pauses a stopwatch: paused segments build up in pPreviousElapsedTime, and ElapsedTime
''' adds the live segment. Setting WorkUnitsDone starts the stopwatch if needed.
''' RefreshTimeRemaining runs on start and on each TimeTimer tick, scales elapsed time by units left
''' over units done, and writes the estimate through the format string in TimeLabel.Tag.
''' </summary>
Public Class TimeProgressBar

    Private pStartTime As DateTime
    Private pPreviousElapsedTime As New TimeSpan(0)
    Private pRunning As Boolean
    Private pLastUpdate As DateTime = Now

    <System.ComponentModel.DefaultValue("False")> _
    <System.ComponentModel.Description("Specifica se il controllo deve considerare l'elaborazione come attiva")> _
    Public Property Running() As Boolean
        Get
            Return pRunning
        End Get
        Set(ByVal v As Boolean)
            If pRunning And Not v Then

                TimeTimer.Stop()
                ' The live segment is added to the total before pRunning turns false, because
                ' ElapsedTime adds the live segment only while running.
                pPreviousElapsedTime = pPreviousElapsedTime.Add(Now.Subtract(pStartTime))

            ElseIf Not pRunning And v Then

                pStartTime = Now
                ' pRunning is still false here, so this first refresh counts only the time from
                ' earlier segments.
                RefreshTimeRemaining()
                TimeTimer.Start()

            End If
            pRunning = v
            TimeLabel.Visible = pRunning
        End Set
    End Property

    Sub StartNow()
        ' Clears the total and restarts the live segment but leaves pRunning as it is.
        pPreviousElapsedTime = TimeSpan.FromSeconds(0)
        pStartTime = Now
    End Sub

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property ElapsedTime() As TimeSpan
        Get
            Dim result As New TimeSpan(pPreviousElapsedTime.Ticks)
            If pRunning Then
                result = result.Add(Now.Subtract(pStartTime))
            End If
            Return result
        End Get
    End Property

    Public Property WorkUnitsTotal() As Integer
        Get
            Return ProgressBar.Maximum
        End Get
        Set(ByVal v As Integer)
            ProgressBar.Maximum = v
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property WorkUnitsDone() As Integer
        Get
            Return ProgressBar.Value
        End Get
        Set(ByVal v As Integer)
            If Not Me.Running Then Me.Running = True
            ' Values above Maximum are clamped to Maximum.
            If v <= Me.WorkUnitsTotal Then
                ProgressBar.Value = v
            Else
                ProgressBar.Value = ProgressBar.Maximum
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property WorkUnitsRemaining() As Integer
        Get
            Return ProgressBar.Maximum - ProgressBar.Value
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property RemainingTime() As TimeSpan
        Get
            Dim ElapsedTime As TimeSpan = Me.ElapsedTime
            If WorkUnitsDone > 0 Then
                ' Example: 30 s elapsed with 20 of 100 units done gives 30 * 80 / 20 = 120 s left.
                Return TimeSpan.FromSeconds(ElapsedTime.TotalSeconds * WorkUnitsRemaining / WorkUnitsDone)
            Else
                Return TimeSpan.MaxValue
            End If
        End Get
    End Property

    Sub RefreshTimeRemaining()
        Dim ElapsedTime As TimeSpan = Me.ElapsedTime
        ' The estimate shows once either elapsed time or the bar value passes 5; until then the
        ' label shows a placeholder.
        If ElapsedTime.TotalSeconds > 5 Or ProgressBar.Value > 5 Then
            Dim Remaining As TimeSpan = Me.RemainingTime
            If Remaining.TotalSeconds >= 1 Then
                TimeLabel.Text = String.Format(TimeLabel.Tag, SHA.TimeSpanFormat(Remaining, SHA.TimeSpanSymbols.Abbreviation, SHA.TimeSpanPart.Hours, SHA.TimeSpanPart.None))
            Else
                TimeLabel.Text = String.Format(TimeLabel.Tag, "qualche istante")
            End If
            pLastUpdate = Now
        Else
            TimeLabel.Text = String.Format(TimeLabel.Tag, "(calcolo in corso...)")
        End If
    End Sub

    Private Sub TimeTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimeTimer.Tick
        Me.RefreshTimeRemaining()
    End Sub

End Class
