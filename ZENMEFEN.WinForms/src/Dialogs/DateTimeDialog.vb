' A modal date picker is built and shown by the shared DateTimeDialog.Show overloads, which return
' the chosen date or Nothing. The shorter overloads pass on defaults to the full one: an open
' range and the Long format. The full overload maps the Date limits onto the picker's own bounds,
' then applies the format and the initial value before showing the form. The form's Caption setter
' resizes the form to fit the text, and the buttons set DialogResult.
#Region "Option Statements"

Option Explicit On
Option Infer Off
Option Strict On

#End Region

#Region "Imports Statements"

Imports ZENMEFEN.Base

#End Region

Namespace Dialogs

Friend Class DateTimeDialogEx

    Public Sub New()

        ' Chiamata richiesta dalla Progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub

    Public Property Caption() As String
        Get
            Return CaptionLabel.Text
        End Get
        Set(ByVal Value As String)
            ' This measure-and-resize step is the same as ComboBoxDialogEx.Caption: the form
            ' height changes by the measured height minus the label height.
            Dim grDisp As Drawing.Graphics = Drawing.Graphics.FromHwnd(Me.Handle)
            Dim strFmt As New Drawing.StringFormat
            Dim ptR As Drawing.SizeF

            Try
                ' Set the format of the string.
                strFmt.Alignment = Drawing.StringAlignment.Near
                strFmt.LineAlignment = Drawing.StringAlignment.Near
                strFmt.Trimming = Drawing.StringTrimming.EllipsisWord

                ' Measure the string.
                ptR = grDisp.MeasureString(Value + " +++", CaptionLabel.Font, CaptionLabel.Width, strFmt)

                ' Increase window height according to string height.
                Me.Height = CInt(Me.Height + (ptR.Height - CaptionLabel.Height))

                CaptionLabel.Text = Value

            Finally
                grDisp.Dispose()
                grDisp = Nothing
                strFmt.Dispose()

            End Try
        End Set
    End Property

    Private Sub OKBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBtn.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

End Class

Public Class DateTimeDialog

    Public Shared Function Show(ByVal Title As String, ByVal Caption As String, ByVal InitialValue As Date) As Date
        Return Show(Title, Caption, InitialValue, Date.MinValue, Date.MaxValue)
    End Function

    Public Shared Function Show(ByVal Title As String, ByVal Caption As String, ByVal InitialValue As Date, ByVal MinValue As Date, ByVal MaxValue As Date) As Date
        Return Show(Title, Caption, InitialValue, MinValue, MaxValue, Windows.Forms.DateTimePickerFormat.Long, "")
    End Function

    Public Shared Function Show(ByVal Title As String, ByVal Caption As String, ByVal InitialValue As Date, ByVal MinValue As Date, ByVal MaxValue As Date, ByVal Format As Windows.Forms.DateTimePickerFormat, ByVal CustomFormat As String) As Date
        Using Dlg As New DateTimeDialogEx

            Dlg.Text = Title
            Dlg.Caption = Caption
            ' Date.MinValue and Date.MaxValue stand for "no limit" and are replaced by the
            ' picker's own limits. The picker's MinDate and MaxDate reject dates outside that
            ' narrower range.
            If MinValue = Date.MinValue Then
                Dlg.DateTimePicker.MinDate = Windows.Forms.DateTimePicker.MinimumDateTime
            Else
                Dlg.DateTimePicker.MinDate = MinValue
            End If
            If MaxValue = Date.MaxValue Then
                Dlg.DateTimePicker.MaxDate = Windows.Forms.DateTimePicker.MaximumDateTime
            Else
                Dlg.DateTimePicker.MaxDate = MaxValue
            End If
            Dlg.DateTimePicker.Format = Format
            ' CustomFormat is set only for the Custom format, so the CustomFormat argument is
            ' ignored for every other format.
            If Format = Windows.Forms.DateTimePickerFormat.Custom Then _
                Dlg.DateTimePicker.CustomFormat = CustomFormat
            ' The value is set after the bounds because the picker checks it against MinDate and
            ' MaxDate. An initial value outside the range throws instead of being clamped.
            Dlg.DateTimePicker.Value = InitialValue

            If (Dlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                Return Dlg.DateTimePicker.Value
            Else
                ' Nothing converts to the default Date, which is Date.MinValue, so a caller can
                ' detect a cancel by comparing the result with Date.MinValue.
                Return Nothing
            End If
        End Using
    End Function

End Class

End Namespace
