' Each dialog class here wraps a designer form (ComboBoxDialogEx) behind shared Show overloads on
' ComboBoxDialog. Each overload creates the form, sets the title and the caption (which resizes
' the form), fills the combo box and shows it modally. The selected item is returned on OK and
' Nothing otherwise. The form enables OK from the combo box selection and sets DialogResult from
' its two buttons.
#Region "Option Statements"

Option Explicit On
Option Infer Off
Option Strict On

#End Region

#Region "Imports Statements"

Imports ZENMEFEN.Base

#End Region

Namespace Dialogs

#Region "ComboBoxDialogEx"

Friend Class ComboBoxDialogEx

    Public Sub New()

        ' Chiamata richiesta dalla Progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub

    ''' <summary>
    ''' The setter changes the form height by the difference between the measured caption height and
    ''' the label's current height, so a tall caption grows the form and a short one can shrink it.
    ''' For example, a label 20 high and a measured height of 45 add 25 to the form. Reading
    ''' Me.Handle creates the window handle if it does not exist yet.
    ''' </summary>
    Public Property Caption() As String
        Get
            Return CaptionLabel.Text
        End Get
        Set(ByVal Value As String)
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

    Private Sub ComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox.SelectedIndexChanged
        ' OK is enabled only while an item is selected, because SelectedIndex is -1 when nothing
        ' is chosen.
        Me.OKBtn.Enabled = (Me.ComboBox.SelectedIndex >= 0)
    End Sub

End Class

#End Region

#Region "ComboBoxDialog"

Public Class ComboBoxDialog

#Region "Selezione di una stringa da una lista"

    Public Shared Function Show(ByVal Title As String, ByVal Caption As String, ByVal ParamArray Items() As String) As String
        Using Dlg As New ComboBoxDialogEx
            Dlg.Text = Title
            Dlg.Caption = Caption

            ' Popolo la lista dei valori.
            For Each I As String In Items
                Dlg.ComboBox.Items.Add(I)
            Next I

            ' Cancel, or closing the form, returns Nothing, so callers cannot tell a cancel from
            ' an OK with no item.
            If Dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Return CStr(Dlg.ComboBox.SelectedItem)
            Else
                Return Nothing
            End If
        End Using
    End Function

    ''' <summary>
    ''' This overload matches the string version, but the items are added as IDText objects and the
    ''' chosen object is returned as is.
    ''' </summary>
    Public Shared Function Show(ByVal Title As String, ByVal Caption As String, ByVal ParamArray Items() As IDText(Of Integer)) As IDText(Of Integer)
        Using Dlg As New ComboBoxDialogEx
            Dlg.Text = Title
            Dlg.Caption = Caption

            ' Popolo la lista dei valori.
            For Each I As IDText(Of Integer) In Items
                Dlg.ComboBox.Items.Add(I)
            Next I

            If Dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Return CType(Dlg.ComboBox.SelectedItem, IDText(Of Integer))
            Else
                Return Nothing
            End If
        End Using
    End Function

    Public Shared Function Show(ByVal Title As String, ByVal Caption As String, ByVal ParamArray Items() As IDText(Of String)) As IDText(Of String)
        Using Dlg As New ComboBoxDialogEx
            Dlg.Text = Title
            Dlg.Caption = Caption

            ' Popolo la lista dei valori.
            For Each I As IDText(Of String) In Items
                Dlg.ComboBox.Items.Add(I)
            Next I

            If Dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Return CType(Dlg.ComboBox.SelectedItem, IDText(Of String))
            Else
                Return Nothing
            End If
        End Using
    End Function

#End Region

#Region "Selezione di una DataRow da una DataTable"

    Public Shared Function Show(ByVal Title As String, ByVal Caption As String, ByVal DT As System.Data.DataTable, ByVal DescrColumn As String) As System.Data.DataRow
        Using Dlg As New ComboBoxDialogEx
            Dim IDtX As IDText(Of System.Data.DataRow)

            Dlg.Text = Title
            Dlg.Caption = Caption

            ' Popolo la lista dei valori.
            For Each DR As System.Data.DataRow In DT.Rows
                ' Each row is wrapped with itself as the ID, so the selected entry leads straight
                ' back to its DataRow. The shown text comes from DescrColumn, with "-" as the
                ' second argument to SHA.IsNull.
                IDtX = New IDText(Of System.Data.DataRow)(DR, CStr(SHA.IsNull(DR.Item(DescrColumn), "-")))
                Dlg.ComboBox.Items.Add(IDtX)
            Next
            If Dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The row is taken back out through the ID of the selected wrapper.
                Return CType(Dlg.ComboBox.SelectedItem, IDText(Of System.Data.DataRow)).ID
            Else
                Return Nothing
            End If
        End Using
    End Function

#End Region

End Class


#End Region

End Namespace
