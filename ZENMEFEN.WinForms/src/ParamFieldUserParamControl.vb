' Builds a one-row editor for a single parameter definition and reads the entered value back. The
' constructor chooses the editor from the definition's user settings: a plain text box when there
' are none, and otherwise a combo box, numeric spinner, check box, date picker or text box.
' GetValue branches on the chosen control's exact type and passes its raw value through the
' definition's GetValue, except in the plain text-box case.
Imports ZENMEFEN.Base
Public Class ParamFieldUserParamControl

    ''' <summary>
    ''' GetValue reads UserDefinition from this again, so its branches assume the same settings the
    ''' constructor saw.
    ''' </summary>
    Public ReadOnly ParamDef As ParamField.ParamDefinition
    ''' <summary>
    ''' Holds the one editor the constructor created. GetValue dispatches on its exact type, so any
    ''' new kind of editor needs a matching branch there.
    ''' </summary>
    Public ReadOnly EditControl As Control

    Public Sub New(ParamDef As ParamField.ParamDefinition)

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        Me.ParamDef = ParamDef

        ' Without user settings the label shows the raw name, and GetValue returns the text
        ' unconverted.
        If ParamDef.UserDefinition Is Nothing Then
            Dim c As New TextBox
            TitleLabel.Text = ParamDef.Name
            EditControl = c
            c.Dock = DockStyle.Fill
            MainTableLayoutPanel.Controls.Add(c, 1, 0)
        Else
            With ParamDef.UserDefinition
                ' A missing Title falls back to the parameter name.
                TitleLabel.Text = If(.Title, ParamDef.Name)

                If .ComboValues IsNot Nothing Then

                    Dim c As New ComboBox
                    Dim d As IDText(Of Object) = Nothing

                    EditControl = c

                    c.Dock = DockStyle.Fill

                    For Each item In .ComboValues
                        c.Items.Add(item)

                        ' Items are matched to the default by ID. If several match, the last one
                        ' becomes the selection.
                        If item.ID = .DefaultValue Then
                            d = item
                        End If
                    Next

                    If d IsNot Nothing Then
                        c.SelectedItem = d
                    End If

                    ' When null is not allowed and no default matched, the first item is selected.
                    ' For example, three items with no match give index 0, while an empty list
                    ' stays unselected.
                    If Not .AllowNullValue AndAlso c.SelectedIndex < 0 AndAlso c.Items.Count > 0 Then
                        c.SelectedIndex = 0
                    End If

                    MainTableLayoutPanel.Controls.Add(c, 1, 0)

                ElseIf .IsNumeric Then

                    Dim c As New NumericUpDown
                    EditControl = c

                    ' DecimalCount sets the number of decimal digits shown. With 2 and the
                    ' thousands separator on, the spinner shows 1,234.50.
                    c.DecimalPlaces = .DecimalCount
                    c.ThousandsSeparator = True

                    ' Bounds and the default are applied only when supplied. Otherwise the control
                    ' keeps its own limits and start value.
                    If .MinValue IsNot Nothing Then
                        c.Minimum = .MinValue
                    End If

                    If .MaxValue IsNot Nothing Then
                        c.Maximum = .MaxValue
                    End If

                    If .DefaultValue IsNot Nothing Then
                        c.Value = .DefaultValue
                    End If

                    MainTableLayoutPanel.Controls.Add(c, 1, 0)

                Else

                    Select Case .DataType

                        Case TypeCode.Boolean

                            Dim cc As New CheckBox
                            EditControl = cc

                            cc.Text = If(.Title, ParamDef.Name)

                            cc.Dock = DockStyle.Fill
                            cc.TextAlign = ContentAlignment.MiddleLeft

                            ' The check box carries its own caption, so the title label is removed
                            ' and the box spans both columns.
                            MainTableLayoutPanel.Controls.Remove(TitleLabel)
                            MainTableLayoutPanel.Controls.Add(cc, 0, 0)
                            MainTableLayoutPanel.SetColumnSpan(cc, 2)

                        Case TypeCode.DateTime

                            Dim cc As New DateTimePicker
                            EditControl = cc

                            cc.Dock = DockStyle.Fill

                            If .DefaultValue IsNot Nothing Then
                                cc.Value = .DefaultValue
                            End If

                            If .MinValue IsNot Nothing Then
                                cc.MinDate = .MinValue
                            End If

                            If .MaxValue IsNot Nothing Then
                                cc.MaxDate = .MaxValue
                            End If

                            ' DecimalCount acts as a switch here: any positive value edits time of
                            ' day, and zero edits a long date. GetValue applies the same test.
                            If .DecimalCount > 0 Then
                                cc.Format = DateTimePickerFormat.Time
                            Else
                                cc.Format = DateTimePickerFormat.Long
                            End If

                            MainTableLayoutPanel.Controls.Add(cc, 1, 0)

                        Case Else
                            Dim cc As New TextBox
                            EditControl = cc
                            ' Char parameters accept a single typed character.
                            If .DataType = TypeCode.Char Then
                                cc.MaxLength = 1
                            End If
                            cc.Dock = DockStyle.Fill
                            MainTableLayoutPanel.Controls.Add(cc, 1, 0)
                    End Select

                End If

            End With

        End If

    End Sub

    Public Function GetValue() As Object
        ' Types are compared exactly, so a subclass of these controls would reach the exception.
        Dim c As Type = EditControl.GetType
        If c = GetType(TextBox) Then

            'TextBox
            If ParamDef.UserDefinition Is Nothing Then
                Return CType(EditControl, TextBox).Text
            End If
            Return ParamDef.UserDefinition.GetValue(CType(EditControl, TextBox).Text)

        ElseIf c = GetType(ComboBox) Then

            'ComboBox
            Dim cc As ComboBox = CType(EditControl, ComboBox)
            ' With no selection the result is Nothing, with no conversion.
            If cc.SelectedIndex > -1 Then
                Return ParamDef.UserDefinition.GetValue(CType(cc.SelectedItem, IDText(Of Object)).ID)
            Else
                Return Nothing
            End If

        ElseIf c = GetType(NumericUpDown) Then

            'NumericUpDown
            Dim cc As NumericUpDown = CType(EditControl, NumericUpDown)
            Return ParamDef.UserDefinition.GetValue(cc.Value)

        ElseIf c = GetType(DateTimePicker) Then

            'DateTimePicker
            Dim cc As DateTimePicker = CType(EditControl, DateTimePicker)

            ' In date mode the time part is dropped. A value of 14:30 on a given day is converted
            ' as that day at midnight.
            If ParamDef.UserDefinition.DecimalCount > 0 Then
                Return ParamDef.UserDefinition.GetValue(cc.Value)
            Else
                Return ParamDef.UserDefinition.GetValue(cc.Value.Date)
            End If

        ElseIf c = GetType(CheckBox) Then

            'CheckBox
            Dim cc As CheckBox = CType(EditControl, CheckBox)
            Return ParamDef.UserDefinition.GetValue(cc.Checked)

        Else

            Throw New ArgumentException("Editcontrol of type " & EditControl.GetType.Name & " not expected")

        End If

    End Function

End Class
