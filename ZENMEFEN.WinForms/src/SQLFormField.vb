' Builds the input fields of a form from XML field nodes and lays them out in a column on a
' SQLFormControl. The abstract SQLFormField reads the shared node attributes; each subclass adds
' its own attributes, creates its concrete control in OnCreateControl, and supplies its own
' validation and error colouring. Callers run CreateControl once before using Text, Value,
' Validate or IsInError, since those all reach the created controls. Each field places its caption
' label at the parent's LastPositionY and then moves that value below its error label, so fields
' must be created in display order.
Imports System.Data.SqlClient
Imports ZENMEFEN.Data
Imports System.Xml

''' <summary>
''' Subclasses must call MyBase.OnCreateControl first, so the caption label exists before
''' SetCommonProperties, and must assign pControl, because CreateControl positions the error label
''' from pControl.
''' </summary>
Public MustInherit Class SQLFormField

    Protected pControl As Control
    Protected pLabelControl As Label
    Protected pErrorLabel As Label
    Public Node As XmlNode
    Public Name As String
    Public Caption As String
    Public InitialValue As String = Nothing
    Public AllowNull As Boolean = True
    Public DataType As FieldDataType = FieldDataType.String
    Public [Readonly] As Boolean = False
    Public ID As Integer
    Public Tag As String = Nothing
    Protected ParentControl As SQLFormControl
    Protected MustOverride Function OnValidate() As String
    Protected MustOverride Function GetIsInError() As Boolean
    Protected MustOverride Sub SetIsInError(ByVal value As Boolean)

    Protected Sub New(ByVal Node As XmlNode, ByVal ParentControl As SQLFormControl)
        Me.Node = Node
        Me.ParentControl = ParentControl
        ' Name and Caption are required: XmlAttributeCollection.Item returns Nothing for a missing
        ' attribute, so reading Value then throws a NullReferenceException.
        Name = Node.Attributes.Item("Name").Value
        Caption = Node.Attributes.Item("Caption").Value
        InitialValue = XML.GetXMLAttributeValue(Node, "InitialValue")
        AllowNull = XML.GetXMLAttributeBoolValue(Node, "AllowNull", True)
        ' The match ignores case, so "decimal" or "Decimal" both give FieldDataType.Decimal, and a
        ' missing attribute falls back to String.
        Select Case XML.GetXMLAttributeValue(Node, "DataType", "String").ToUpper
            Case "STRING" : DataType = FieldDataType.String
            Case "NUMBER" : DataType = FieldDataType.Number
            Case "DECIMAL" : DataType = FieldDataType.Decimal
            Case "DATE" : DataType = FieldDataType.Date
            Case Else : Throw New ArgumentOutOfRangeException("DataType del nodo " & Name & " non valido")
        End Select
        [Readonly] = XML.GetXMLAttributeBoolValue(Node, "ReadOnly", "False")
        Tag = XML.GetXMLAttributeValue(Node, "Tag")
    End Sub

    Public Property Text As String
        Get
            ' This reads the base Control property, which returns pControl, not the typed Control
            ' that each subclass declares with the same name; before CreateControl pControl is
            ' Nothing and this throws.
            Return Control.Text
        End Get
        Set(ByVal value As String)
            Control.Text = value
        End Set
    End Property

    Public Property Value As Object
        Get
            Select Case DataType
                ' The conversions throw on empty or unparsable text, so call Validate first and
                ' check for empty text, which Validate accepts when AllowNull is set.
                ' They use the current culture, as the TryParse checks in OnValidate do.
                Case FieldDataType.Date : Return CDate(Me.Text)
                Case FieldDataType.Decimal : Return CDec(Me.Text)
                Case FieldDataType.Number : Return CLng(Me.Text)
                Case FieldDataType.String : Return (Me.Text)
                Case Else : Throw New ApplicationException("Tipo di dati non corretto nel campo " & Name)
            End Select
        End Get
        Set(ByVal value As Object)
            Me.Text = CStr(value)
        End Set
    End Property

    ''' <summary>
    ''' The order matters: OnCreateControl must set pLabelControl and pControl before the error
    ''' label can be placed under the control.
    ''' </summary>
    Public Sub CreateControl()
        'Creo il controllo
        OnCreateControl()
        'Creo l'etichetta di errore
        pErrorLabel = New Label
        With pErrorLabel
            ' For example, a control with Top 10 and Height 20 ends at 30, so the error label
            ' spans 33 to 53 and LastPositionY becomes 58 for the next field's caption.
            .Top = pControl.Bottom + 3
            .Height = 20
            .Left = pLabelControl.Right + 1
            .Width = ParentControl.Width - .Left - 10
            .Text = ""
            .Name = Name & "ErrorLabel"
            .Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
            .ForeColor = Color.Red
            .Font = New Font(.Font, FontStyle.Bold)
        End With
        ParentControl.Controls.Add(pErrorLabel)
        ' Advancing LastPositionY here is what stacks the next field's label below this one.
        ParentControl.LastPositionY = pErrorLabel.Bottom + 5
    End Sub

    Protected Overridable Sub OnCreateControl()
        pLabelControl = New Label
        With pLabelControl
            .Top = ParentControl.LastPositionY
            .Height = 20
            .Left = 10
            ' CaptionMaxWidth is taken from the parent, so every caption label has the same width
            ' and all input controls start in one column.
            .Width = ParentControl.CaptionMaxWidth + 10
            .Text = SHA.IsNull(Caption, "Campo '" & Name & "':")
            .Name = Name & "Label"
            .Anchor = AnchorStyles.Left Or AnchorStyles.Top
        End With
        ParentControl.Controls.Add(pLabelControl)
    End Sub

    ''' <summary>
    ''' The control shares the label's row and height, and its right edge stays 10 pixels inside the
    ''' parent; with a parent width of 400 and a label ending at 111, the control gets Left 112 and
    ''' Width 278.
    ''' </summary>
    Protected Sub SetCommonProperties(ByVal Ctrl As Control)
        With Ctrl
            .Top = pLabelControl.Top
            .Left = pLabelControl.Right + 1
            .Height = pLabelControl.Height
            .Width = ParentControl.Width - .Left - 10
            .Name = Name & "Control"
            ' Storing the field in the control's Tag lets code that only holds the control find
            ' its SQLFormField.
            .Tag = Me
            .Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
        End With
    End Sub

    Public ReadOnly Property Control() As Control
        Get
            Return pControl
        End Get
    End Property

    ''' <summary>
    ''' A Nothing result means valid; any other string is the message, which is shown in the error
    ''' label and also returned to the caller.
    ''' </summary>
    Public Function Validate() As String
        Dim Result As String = OnValidate()
        If Result Is Nothing Then
            IsInError = False
            pErrorLabel.Text = ""
        Else
            IsInError = True
            pErrorLabel.Text = Result
        End If
        Return Result
    End Function

    Public Property IsInError() As Boolean
        Get
            Return GetIsInError()
        End Get
        Set(ByVal value As Boolean)
            SetIsInError(value)
        End Set
    End Property

End Class

Public Class SQLFormTextBox
    Inherits SQLFormField

    Private WithEvents pTextBox As TextBox
    Public Lines As Integer = 1

    Public Sub New(ByVal Node As XmlNode, ByVal ParentControl As SQLFormControl)
        MyBase.New(Node, ParentControl)
        ' CInt throws if the Lines attribute is not numeric, which stops the field from being
        ' built.
        Lines = CInt(XML.GetXMLAttributeValue(Node, "Lines", "1"))
    End Sub

    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
        pTextBox = New TextBox
        SetCommonProperties(pTextBox)
        ' Only Nothing is skipped here, so an empty InitialValue is still passed to Eval.
        If InitialValue IsNot Nothing Then pTextBox.Text = ParentControl.Eval(InitialValue)
        ' A single-line TextBox keeps its font-based height, so Multiline is needed for the larger
        ' height below to take effect.
        If Lines > 1 Then pTextBox.Multiline = True
        ' The height set by SetCommonProperties is multiplied, so with a label height of 20 and
        ' Lines = 3 the box becomes 60 high.
        pTextBox.Height = pTextBox.Height * Lines
        'Aggiungo il controllo
        ParentControl.Controls.Add(pTextBox)
        pControl = pTextBox
    End Sub

    Public ReadOnly Property Control() As TextBox
        Get
            Return CType(pControl, TextBox)
        End Get
    End Property

    Protected Overrides Function OnValidate() As String
        'Controllo se il campo può essere nullo
        If Not AllowNull AndAlso Text = "" Then Return "Valore necessario"
        ' An empty value is accepted at this point, because the AllowNull check above has already
        ' run; the type checks below apply only to non-empty text.
        If Text = "" Then Return Nothing
        'Controllo il tipo di dati
        Select Case DataType
            Case FieldDataType.Date
                Dim d As Date
                ' TryParse uses the current culture, the same as the CDate, CDec and CLng calls in
                ' Value, so text that passes here converts there.
                If Not Date.TryParse(Text, d) Then Return "Inserire una data/ora"
            Case FieldDataType.Decimal
                Dim d As Decimal
                If Not Decimal.TryParse(Text, d) Then Return "Inserire un valore numerico decimale"
            Case FieldDataType.Number
                Dim d As Long
                If Not Long.TryParse(Text, d) Then Return "Inserire un valore numerico intero"
        End Select
        'Se sono qua va bene
        Return Nothing
    End Function

    Protected Overrides Function GetIsInError() As Boolean
        ' The error state is not stored anywhere else; it is read back from the background colour
        ' that SetIsInError sets.
        Return (Me.Control.BackColor = Color.Red)
    End Function

    Protected Overrides Sub SetIsInError(ByVal value As Boolean)
        Me.Control.BackColor = IIf(value, Color.Red, SystemColors.Window)
        Me.Control.ForeColor = IIf(value, Color.White, SystemColors.WindowText)
    End Sub

End Class

Public Class SQLFormComboBox
    Inherits SQLFormField

    Private WithEvents pComboBox As ComboBox
    Public DropDownStyle As ComboBoxStyle

    Public Sub New(ByVal Node As XmlNode, ByVal ParentControl As SQLFormControl)
        MyBase.New(Node, ParentControl)
        Select XML.GetXMLAttributeValue(Node, "DropDownStyle", "DropDownList").ToUpper
            Case "DROPDOWN" : DropDownStyle = ComboBoxStyle.DropDown
            Case "DROPDOWNLIST" : DropDownStyle = ComboBoxStyle.DropDownList
            Case Else : Throw New Exception("Attributo DropDownStyle di " & Name & " non previsto")
        End Select
    End Sub

    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
        pComboBox = New ComboBox
        SetCommonProperties(pComboBox)
        ' Unlike the text box, an empty InitialValue is skipped here and is not evaluated.
        If InitialValue IsNot Nothing AndAlso InitialValue <> "" Then
            pComboBox.Text = ParentControl.Eval(InitialValue)
        End If
        pComboBox.DropDownStyle = DropDownStyle
        'Aggiungo il controllo
        ParentControl.Controls.Add(pComboBox)
        pControl = pComboBox
    End Sub

    Public ReadOnly Property Control() As ComboBox
        Get
            Return CType(pControl, ComboBox)
        End Get
    End Property

    ''' <summary>
    ''' This applies the same null and type rules as the text box, checked against the combo box
    ''' text.
    ''' </summary>
    Protected Overrides Function OnValidate() As String
        'Controllo se il campo può essere nullo
        If Not AllowNull AndAlso Text = "" Then Return "Valore necessario"
        If Text = "" Then Return Nothing
        'Controllo il tipo di dati
        Select Case DataType
            Case FieldDataType.Date
                Dim d As Date
                If Not Date.TryParse(Text, d) Then Return "Inserire una data/ora"
            Case FieldDataType.Decimal
                Dim d As Decimal
                If Not Decimal.TryParse(Text, d) Then Return "Inserire un valore numerico decimale"
            Case FieldDataType.Number
                Dim d As Long
                If Not Long.TryParse(Text, d) Then Return "Inserire un valore numerico intero"
        End Select
        'Se sono qua va bene
        Return Nothing
    End Function

    Protected Overrides Function GetIsInError() As Boolean
        Return (Me.Control.BackColor = Color.Red)
    End Function

    Protected Overrides Sub SetIsInError(ByVal Value As Boolean)
        Me.Control.BackColor = IIf(Value, Color.Red, SystemColors.Window)
        Me.Control.ForeColor = IIf(Value, Color.White, SystemColors.WindowText)
    End Sub

End Class

Public Class SQLFormBrowsableTextBox
    Inherits SQLFormField

    ''' <summary>
    ''' WithEvents is needed so the Handles clause below receives the Browse event.
    ''' </summary>
    Private WithEvents pBTextBox As BrowsableTextbox

    Public Sub New(ByVal Node As XmlNode, ByVal ParentControl As SQLFormControl)
        MyBase.New(Node, ParentControl)
    End Sub

    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
        pBTextBox = New BrowsableTextbox
        ' The user cannot type into this field; its text is expected to come from InitialValue or
        ' from a handler of the browse request.
        pBTextBox.Readonly = True
        SetCommonProperties(pBTextBox)
        If InitialValue IsNot Nothing AndAlso InitialValue <> "" Then pBTextBox.Text = ParentControl.Eval(InitialValue)
        ParentControl.Controls.Add(pBTextBox)
        pControl = pBTextBox
    End Sub

    Public ReadOnly Property Control() As BrowsableTextbox
        Get
            Return CType(pControl, BrowsableTextbox)
        End Get
    End Property

    ''' <summary>
    ''' The browse request is handed to the parent control with this field attached, so the parent's
    ''' handler can tell which field asked.
    ''' </summary>
    Private Sub pBTextBox_Browse(ByVal sender As Object, ByVal e As System.EventArgs) Handles pBTextBox.Browse
        ParentControl.RaiseFieldBrowse(Me)
    End Sub

    ''' <summary>
    ''' Only the null rule is checked; DataType is not enforced for this field.
    ''' </summary>
    Protected Overrides Function OnValidate() As String
        'Controllo se il campo può essere nullo
        If Not AllowNull AndAlso Text = "" Then Return "Valore necessario"
        'Se sono qua va bene
        Return Nothing
    End Function

    Protected Overrides Function GetIsInError() As Boolean
        Return (Me.Control.BackColor = Color.Red)
    End Function

    Protected Overrides Sub SetIsInError(ByVal Value As Boolean)
        ' The normal colours are the Control system colours rather than Window, to match the
        ' read-only look of the box.
        Me.Control.BackColor = IIf(Value, Color.Red, SystemColors.Control)
        Me.Control.ForeColor = IIf(Value, Color.White, SystemColors.ControlText)
    End Sub

End Class
