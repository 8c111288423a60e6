''' <summary>
''' Dialog that lets the user pick a time for one day and hands it back in SelectedTime when
''' DialogResult is OK. The constructors seed the picker, and Load sets up the buttons and the
''' virtual-midnight note. The OK handler maps the picked time onto the right calendar day.
''' </summary>
Public Class AddTimbDialog
    Public DayDate As Date
    Public SelectedTime As Date
    Public Sub New(DayDate As Date)
        InitializeComponent()
        Me.DayDate = DayDate
        SelectedTime = DayDate
        TimbTimeDateTimePicker.Value = DayDate.Date
        TitleLabel.Text = String.Format(TitleLabel.Text, DayDate)
    End Sub
    Public Sub New(DayDate As Date, DefaultTime As Date)
        ' SelectedTime still holds DayDate here; only the picker shows DefaultTime until OK.
        Me.New(DayDate)
        TimbTimeDateTimePicker.Value = DefaultTime
    End Sub
    Private Sub CancelBtn_Click(sender As Object, e As EventArgs) Handles CancelBtn.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub OKBtn_Click(sender As Object, e As EventArgs) Handles OKBtn.Click
        ' Focus and DoEvents let pending picker input be processed before Value is read.
        OKBtn.Focus()
        Application.DoEvents()
        ' Times before virtual midnight count as the next day: with 04:00, picking 02:30 on the
        ' 10th gives 02:30 on the 11th.
        If TimbTimeDateTimePicker.Value.TimeOfDay >= Config.VirtualMidnightTime Then
            SelectedTime = TimbTimeDateTimePicker.Value
        Else
            SelectedTime = TimbTimeDateTimePicker.Value.AddDays(1)
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub AddTimbDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RegisterControl(OKBtn, My.Resources.Spunta64)
        RegisterControl(CancelBtn, My.Resources.Cancel64)
        SetFormInScreen(Me)
        RegisterForm(Me)
        VirtualMidnightInfoLabel.Visible = (Config.VirtualMidnightTime.TotalMinutes > 0)
        If VirtualMidnightInfoLabel.Visible Then VirtualMidnightInfoLabel.Text =
            String.Format(VirtualMidnightInfoLabel.Text, Config.VirtualMidnightTime, DayDate)
    End Sub

    Private Sub TimbTimeDateTimePicker_ValueChanged(sender As Object, e As EventArgs) Handles TimbTimeDateTimePicker.ValueChanged

    End Sub
End Class
