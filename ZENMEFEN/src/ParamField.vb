' Expands a template string by replacing delimited placeholders (by default "{Name}") with values
' taken from a case-insensitive dictionary, reached through dotted member paths by reflection, or
' requested from the host through an event. Evaluate scans the definition with FindParam, which
' parses each placeholder body into a ParamDefinition. GetParamValue then resolves the value,
' FormatValue turns it into text and EncodeValue optionally transforms that text before it is
' spliced back in. ToString caches the expanded text and evaluates again when the cache has been
' cleared (by setting Definition or ParamValues) or when the values collection reports a change.
' The Definition setter accepts an "@opt:" header that overrides the delimiters in Options, or an
' "@static:" prefix that turns expansion off.
Imports ZENMEFEN.SHA
Imports System.Reflection
Imports System.ComponentModel

''' <summary>
''' Implementazione del campo parametrizzato
''' </summary>
''' <remarks></remarks>
Public Class ParamField

    ''' <summary>
    ''' Insieme dei parametri e i loro valori come coppie <chiave, valore>
    ''' </summary>
    ''' <remarks>La chiave non è case-sensitive</remarks>
    <Serializable()> _
    Public Class ParamValuesCollection
        Inherits Dictionary(Of String, Object)

        ''' <summary>
        ''' Set by each mutating overload below, read by ParamField.ToString to decide whether the
        ''' cached expansion must be rebuilt, and cleared by ResetIsChanged.
        ''' </summary>
        Private pIsChanged As Boolean = False

        Sub New()
            ' The OrdinalIgnoreCase comparer makes "Name", "NAME" and "name" one key, so
            ' placeholder names need not match the casing of the stored keys.
            MyBase.New(StringComparer.OrdinalIgnoreCase)
        End Sub

#Region "Gestione insieme"


        ''' <summary>
        ''' Serialization constructor used through Dictionary's ISerializable support; pIsChanged
        ''' keeps its initial False, so a deserialized collection starts as unchanged.
        ''' </summary>
        Protected Sub New(ByVal serializationInfo As System.Runtime.Serialization.SerializationInfo, ByVal streamingContext As System.Runtime.Serialization.StreamingContext)
            MyBase.New(serializationInfo, streamingContext)
        End Sub

        ''' <summary>
        ''' These Overloads members hide the base ones only for calls made through a
        ''' ParamValuesCollection reference; a call made through a Dictionary or IDictionary
        ''' reference reaches the base member and does not set the flag. A duplicate key makes the
        ''' base Add throw before the flag is set.
        ''' </summary>
        Public Overloads Sub Add(ByVal [Key] As String, ByVal [Value] As Object)
            MyBase.Add([Key], [Value])
            pIsChanged = True
        End Sub

        ''' <summary>
        ''' Marks a change even when the collection was already empty.
        ''' </summary>
        Public Overloads Sub Clear()
            MyBase.Clear()
            pIsChanged = True
        End Sub

        ''' <summary>
        ''' The getter throws KeyNotFoundException for a missing key, as the base indexer does. The
        ''' setter adds or replaces the entry and always marks a change, even when the same value is
        ''' assigned again.
        ''' </summary>
        Default Public Overloads Property Item(ByVal [Key] As String) As Object
            Get
                Return MyBase.Item([Key])
            End Get
            Set(ByVal value As Object)
                MyBase.Item([Key]) = value
                pIsChanged = True
            End Set
        End Property

        Public Overloads Function Remove(ByVal [Key] As String) As Boolean
            Dim RetVal As Boolean = MyBase.Remove([Key])
            ' Only a removal that actually happened marks a change; removing an absent key returns
            ' False and leaves the flag as it was.
            If RetVal Then
                pIsChanged = True
            End If
            Return RetVal
        End Function

        ''' <summary>
        ''' Indica se l'insieme è cambiato rispetto all'ultima chiamata a ResetIsChanged
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property IsChanged() As Boolean
            Get
                Return pIsChanged
            End Get
        End Property

        ''' <summary>
        ''' Ripristina il valore di IsSChanged a false
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ResetIsChanged()
            pIsChanged = False
        End Sub

#End Region
    End Class

    Public Class OptionsInfo
        Public ParamStart As String
        Public ParamEnd As String
        Public FormatModifierStart As String
        Public FormatModifierEnd As String
        Public EscapeModifier As String
        Public NullModifierSeparator As String
        Public EncoderModifierSeparator As String
        Public UserParamStart As String
        Public UserParamEnd As String

        Sub New()
            ParamStart = "{"
            ParamEnd = "}"
            FormatModifierStart = "["
            FormatModifierEnd = "]"
            ' When EscapeModifier sits right before ParamStart, FindParam removes it and keeps the
            ' opener as literal text.
            EscapeModifier = "\"
            NullModifierSeparator = "|"
            EncoderModifierSeparator = "@"
            UserParamStart = "/*"
            UserParamEnd = "*/"
        End Sub
    End Class


    ''' <summary>
    ''' Describes how a user may edit a parameter. It is parsed from a semicolon-separated string
    ''' written between UserParamStart and UserParamEnd, in the order title; type; default; null
    ''' value; allow null; decimals; min; max; combo values. Any position may be left empty to take
    ''' its default.
    ''' </summary>
    Public Class UserParamDefinition

        Public Title As String
        Public DataType As TypeCode
        Public DefaultValue As Object
        Public NullValue As Object
        Public AllowNullValue As Boolean
        Public DecimalCount As Integer
        Public MinValue As Object
        Public MaxValue As Object
        Public ComboValues As IDText(Of Object)()

        Public Sub New(ByVal DefinitionString As String, ByVal ParamName As String)
            ' A Nothing definition is treated as empty; splitting "" yields one empty part, so
            ' every field takes its default. For example, parameter X gets the title "Campo X" and
            ' the type String.
            Dim Parts() As String = If(DefinitionString, "").Split(";")
            Dim ValuesParts() As String
            Dim Index As Integer
            For Index = 0 To Parts.Length - 1
                ' Every part is trimmed and passed through StringDeApix before it is interpreted.
                Parts(Index) = StringDeApix(Parts(Index).Trim)
            Next

            'Se il titolo non è specificato lo si prelevo dal nome del parametro
            If Parts.Length > 0 AndAlso Parts(0).Length > 0 Then
                Title = Parts(0)
            Else
                Title = "Campo " & ParamName
            End If

            'Se il tipo di dato non è specificato, lo si considera stringa
            If Parts.Length > 1 AndAlso Parts(1).Length > 0 Then
                'Prelevo il nome del tipo di dato
                If Not [Enum].TryParse(Parts(1), True, DataType) Then
                    Throw New ArgumentException("Data type " & Parts(1) & " not valid for param " & ParamName)
                End If
            Else
                DataType = TypeCode.String
            End If

            'Il valore di default, se non specificato, dipende dal tipo di dato
            If Parts.Length > 2 AndAlso Parts(2).Length > 0 Then
                ' Conversion uses the current culture, so "1,5" means one and a half under a
                ' culture with a comma decimal separator. A failed conversion here is not wrapped,
                ' unlike the null, min and max values below.
                DefaultValue = Convert.ChangeType(Parts(2), DataType, Globalization.CultureInfo.CurrentCulture)
            ElseIf IsNumeric Then
                DefaultValue = Convert.ChangeType(0, DataType, Globalization.CultureInfo.CurrentCulture)
            Else
                Select Case DataType
                    Case TypeCode.Boolean
                        DefaultValue = False
                    Case TypeCode.Char, TypeCode.String
                        DefaultValue = Nothing
                    Case TypeCode.DateTime
                        ' A DateTime default holds the moment the definition was parsed.
                        DefaultValue = Now
                    Case Else
                        DefaultValue = Nothing
                End Select
            End If

            'Il valore NULL, se non specificato, è la stringa vuota
            If Parts.Length > 3 AndAlso Parts(3).Length > 0 Then
                Try
                    NullValue = Convert.ChangeType(Parts(3), DataType, Globalization.CultureInfo.CurrentCulture)
                Catch ex As Exception
                    Throw New ArgumentException("Null value " & Parts(3) & " is not valid for type " & DataType.ToString & " in param " & ParamName, ex)
                End Try
            Else
                Select Case DataType
                    Case TypeCode.String
                        ' For strings the empty text is the null marker, so GetValue turns a user
                        ' value "" into Nothing.
                        NullValue = ""
                    Case Else
                        NullValue = Nothing
                End Select
            End If

            'ALlow Null allora se non specificato è vero
            If Parts.Length > 4 AndAlso Parts(4).Length > 0 Then
                AllowNullValue = ConvertToBoolean(Parts(4), True)
            Else
                AllowNullValue = True
            End If

            'Il numero di decimali se non specificato è 0 (per i numeri) o 3 (per i decimali)
            If Parts.Length > 5 AndAlso Parts(5).Length > 0 Then
                ' Any integer text is accepted, negative values included.
                If Not Integer.TryParse(Parts(5), DecimalCount) Then
                    Throw New ArgumentException("Decimal count not valid in param " & ParamName & ": " & Parts(5))
                End If
            Else
                Select Case DataType
                    ' Floating types default to three decimals and every other type to zero.
                    Case TypeCode.Double, TypeCode.Decimal, TypeCode.Single
                        DecimalCount = 3
                    Case Else
                        DecimalCount = 0
                End Select
            End If

            'Il valore minimo è sempre lo stesso tipo del parametro
            If Parts.Length > 6 AndAlso Parts(6).Length > 0 Then
                ' Min and max values are converted to DataType with the current culture; a failure
                ' is rethrown as ArgumentException that names the parameter and keeps the original
                ' exception as inner.
                Try
                    MinValue = Convert.ChangeType(StringDeApix(Parts(6)), DataType, Globalization.CultureInfo.CurrentCulture)
                Catch ex As Exception
                    Throw New ArgumentException("Min value " & Parts(6) & " is not valid for type " & DataType.ToString & " in param " & ParamName, ex)
                End Try
            Else
                MinValue = Nothing
            End If
            If Parts.Length > 7 AndAlso Parts(7).Length > 0 Then
                Try
                    MaxValue = Convert.ChangeType(Parts(7), DataType, Globalization.CultureInfo.CurrentCulture)
                Catch ex As Exception
                    Throw New ArgumentException("Max value " & Parts(7) & " is not valid for type " & DataType.ToString & " in param " & ParamName, ex)
                End Try
            Else
                MaxValue = Nothing
            End If

            'Valori combo: il formato è valoreDB, Testo|valoreDB,Testo|ecc...
            ' Separatore del valore dal testo è la virgola
            'Se specificato solo un valore senza il testo, si assume che il testo sia uguale al valore stesso
            If Parts.Length > 8 AndAlso Parts(8).Length > 0 Then
                ' Items are separated by "|" and an id is separated from its text by ",". For
                ' Int32, "1,Uno|2,Due|3" gives (1,"Uno"), (2,"Due"), (3,"3"): a lone value uses
                ' its raw text. An item with more than one comma throws. Because the whole
                ' definition was first split on ";", combo text cannot contain ";".
                ValuesParts = Parts(8).Split("|")
                Dim ValuesFixed As Integer = 0
                ' The array has one slot per "|" item, and ValuesFixed advances once per item, so
                ' every slot is filled in order.
                ReDim ComboValues(ValuesParts.Length - 1)
                For Each ComboPart As String In ValuesParts
                    Dim ComboItem() As String = ComboPart.Split(",")
                    If ComboItem.Length = 1 Then
                        ComboValues(ValuesFixed) = New IDText(Of Object)(Convert.ChangeType(ComboItem(0), DataType, Globalization.CultureInfo.CurrentCulture), ComboItem(0))
                    ElseIf ComboItem.Length = 2 Then
                        ComboValues(ValuesFixed) = New IDText(Of Object)(Convert.ChangeType(ComboItem(0), DataType, Globalization.CultureInfo.CurrentCulture), ComboItem(1))
                    Else
                        Throw New ArgumentException("Combo values not correctly formatted in param " & ParamName & ": " & Parts(8))
                    End If
                    ValuesFixed += 1
                Next
            Else
                ComboValues = Nothing
            End If
        End Sub

        Public ReadOnly Property IsNumeric As Boolean
            Get
                ' Relies on the numeric order of TypeCode: SByte through Decimal covers all
                ' integer and floating types, while Boolean, Char, DateTime and String fall
                ' outside.
                Return TypeCode.SByte <= DataType AndAlso DataType <= TypeCode.Decimal
            End Get
        End Property

        ''' <summary>
        ''' Nothing stays Nothing. A value equal to NullValue becomes Nothing only when
        ''' AllowNullValue is set; any other value is returned unchanged. Equals is type-sensitive,
        ''' so an Int32 0 does not match a Double 0.
        ''' </summary>
        Public Function GetValue(ByVal UserValue As Object) As Object
            If UserValue Is Nothing Then
                Return Nothing
            ElseIf AllowNullValue AndAlso NullValue IsNot Nothing AndAlso UserValue.Equals(NullValue) Then
                Return Nothing
            Else
                Return UserValue
            End If
        End Function

    End Class

    ''' <summary>
    ''' Raised by GetParamValue for a root name that is not in the values collection; a handler
    ''' supplies the value by setting Value, which stays Nothing if no handler does.
    ''' </summary>
    Public Class ParamValueRequestEventArgs
        Inherits EventArgs
        ''' <summary>
        ''' Nome parametro di cui si necessita il valore
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Name As String
        ''' <summary>
        ''' Valore di ritorno: da settare nel caso sia possibile recuperare tale parametro
        ''' </summary>
        ''' <remarks></remarks>
        Public Value As Object

        Friend Sub New(ByVal Name As String)
            MyBase.New()
            ' The name is upper-cased with the current culture, so a handler sees the same text
            ' whatever casing the template used.
            Me.Name = Name.ToUpper
        End Sub

    End Class

    ''' <summary>
    ''' Parsed form of one placeholder body, together with its absolute start and full length in the
    ''' string being scanned.
    ''' </summary>
    Public Class ParamDefinition
        Public Name As String
        Public Format As String
        Public FormatLen As Integer
        Public NullValue As String
        ''' <summary>
        ''' Indica la posizione a partire dalla quale è definito il parametro
        ''' </summary>
        ''' <remarks>
        ''' E' la posizione assoluta (parte da 0 = inizio declettura)
        ''' </remarks>
        Public PositionStart As Integer
        ''' <summary>
        ''' The length includes the opening and closing delimiters, as computed by FindParam.
        ''' </summary>
        Public Length As Integer
        Public Encoder As String = ""
        Public Culture As String = System.Globalization.CultureInfo.CurrentCulture.Name
        Public UserDefinition As UserParamDefinition

        ''' <summary>
        ''' Modifiers are peeled off in a fixed order: encoder (at the last separator), user
        ''' definition, null text, then format. What remains becomes Name. A modifier found at index
        ''' 0 is ignored (Pos &gt; 0). Because the encoder is taken from the last separator,
        ''' "x|a@b@URL" gives encoder URL, null text "a@b" and name "x".
        ''' </summary>
        Public Sub New(ByVal ParamStr As String, ByVal Options As ParamField.OptionsInfo, Optional ByVal PositionStart As Integer = 0, Optional Length As Integer = 0)
            Dim Pos As Integer
            Dim EncoderDef As String

            Me.PositionStart = PositionStart
            Me.Length = Length

            'Controllo la presenta di encoder
            Pos = ParamStr.LastIndexOf(Options.EncoderModifierSeparator)
            If Pos > 0 Then
                EncoderDef = ParamStr.Substring(Pos + Options.EncoderModifierSeparator.Length)
                ' A suffix of exactly five characters with "-" in the third position is a culture
                ' name used by String.Format; anything else is an encoder name for EncodeValue.
                ' Only the last separator is examined, so one placeholder cannot set both.
                If EncoderDef.Length = 5 AndAlso EncoderDef.Substring(2, 1) = "-" Then
                    Culture = EncoderDef
                Else
                    Encoder = EncoderDef

                End If
                ParamStr = ParamStr.Substring(0, Pos)
            End If

            'Verifico se l'utente vuole editare questo parametri e imposto le relative opzioni
            Pos = ParamStr.IndexOf(Options.UserParamStart)
            If Pos > 0 Then
                Dim UserParamEnd As Integer = ParamStr.IndexOf(Options.UserParamEnd, Pos + Options.UserParamStart.Length)
                ' When the closing delimiter is missing, IndexOf returns -1, which is below Pos
                ' and so raises the error.
                If UserParamEnd < Pos Then
                    Throw New ArgumentException(Options.UserParamStart & " not terminated by a corresponding " & Options.UserParamEnd)
                End If
                UserDefinition = New UserParamDefinition(ParamStr.Substring(Pos + Options.UserParamStart.Length, UserParamEnd - Pos - Options.UserParamStart.Length), ParamStr.Substring(0, Pos))
                ParamStr = ParamStr.Substring(0, Pos) & ParamStr.Substring(UserParamEnd + Options.UserParamEnd.Length)

            End If

            'Null value
            Pos = ParamStr.IndexOf(Options.NullModifierSeparator)
            ' Everything after the first null separator is the text shown when the value is
            ' Nothing or DBNull.
            If Pos > 0 Then
                NullValue = ParamStr.Substring(Pos + Options.NullModifierSeparator.Length)
                ParamStr = ParamStr.Substring(0, Pos)
            End If

            'Format string
            Pos = ParamStr.IndexOf(":")
            ' ":" takes precedence, so a format may itself contain commas, as in "Amt:#,##0". The
            ' "," width form is tried only when there is no colon, so "Code,-8" gives FormatLen
            ' -8.
            If Pos > 0 Then
                Format = ParamStr.Substring(Pos + 1)
                ParamStr = ParamStr.Substring(0, Pos)
            Else
                Pos = ParamStr.IndexOf(",")
                If Pos > 0 Then
                    ' The text after the comma is converted implicitly to Integer; non-numeric
                    ' text raises InvalidCastException, which FindParam wraps in
                    ' ApplicationException.
                    FormatLen = ParamStr.Substring(Pos + 1)
                    ParamStr = ParamStr.Substring(0, Pos)
                End If
            End If

            Name = ParamStr

        End Sub

        ''' <summary>
        ''' Cases are checked in this order: null text, empty value, FormatLen width, bracket
        ''' substitution, DEC:, LEN:, STR:, and last a .NET format string.
        ''' </summary>
        Public Function FormatValue(ByVal ParamValue As Object, ByVal Options As OptionsInfo) As String
            ' With null text set, Nothing and DBNull produce that text; without it they produce
            ' "".
            If NullValue IsNot Nothing AndAlso (IsDBNull(ParamValue) OrElse ParamValue Is Nothing) Then
                Return NullValue
            End If

            If ParamValue Is Nothing OrElse IsDBNull(ParamValue) Then
                Return ""

            ElseIf Format = "" Then

                ' For "ABCDEFG", FormatLen 3 keeps the last three characters ("EFG") and -3 keeps
                ' the first three ("ABC"). A shorter value is padded by composite alignment: "AB"
                ' with 5 gives "   AB" and with -5 gives "AB   ".
                If FormatLen = 0 Then
                    Return ParamValue.ToString
                Else
                    Dim Str As String = ParamValue.ToString
                    If Str.Length > Math.Abs(FormatLen) Then
                        If FormatLen > 0 Then
                            Return Str.Substring(Str.Length - FormatLen)
                        Else
                            Return Str.Substring(0, Math.Abs(FormatLen))
                        End If
                    Else
                        Return String.Format(New System.Globalization.CultureInfo(Culture), "{0," & FormatLen & "}", Str)
                    End If

                End If

            ElseIf Format.StartsWith(Options.FormatModifierStart) AndAlso Format.EndsWith(Options.FormatModifierEnd) Then
                'Modificatoe inizia e finisce con [] (segnala sostituzione o ramo booleano)
                Dim Val() As String = Format.Substring(Options.FormatModifierStart.Length, Format.Length - Options.FormatModifierStart.Length - Options.FormatModifierEnd.Length).Split(";")
                ' At least two parts are required, and their count must be even.
                If Val.Length < 2 OrElse Val.Length Mod 2 <> 0 Then
                    Throw New ArgumentException("Formato booleano/di sostituzione deve avere due parti/numero parti pari separate da ';'. " & ToString())
                ElseIf ParamValue.GetType Is GetType(Boolean) Then
                    ' A Boolean takes the first part when True and the second when False; any
                    ' further pairs are ignored.
                    Return If(CBool(ParamValue), Val(0), Val(1))
                Else
                    ' Compares ToString with each even-indexed key and returns the text that
                    ' follows the first match. With "[1;Uno;2;Due]", a 2 gives "Due" and a 3 falls
                    ' through to "3".
                    For i As Integer = 0 To Val.Length - 2 Step 2
                        If ParamValue.ToString = Val(i) Then
                            Return Val(i + 1)
                        End If
                    Next
                    Return ParamValue.ToString

                End If

            ElseIf Format.StartsWith("DEC:", StringComparison.OrdinalIgnoreCase) Then
                ' Passes one to three semicolon-separated arguments to DecimalFormat and fills the
                ' missing trailing ones with fixed defaults.
                Dim Val() As String = Format.Substring(4).Split(";")
                With Val
                    Select Case .Length
                        Case 3
                            Return DecimalFormat(ParamValue, Val(0), Val(1), Val(2), True)
                        Case 2
                            Return DecimalFormat(ParamValue, Val(0), Val(1), "ù"c, True)
                        Case 1
                            Return DecimalFormat(ParamValue, Val(0), 0, "ù"c, True)
                        Case Else
                            Throw New ArgumentException("Numero parametri formattazione decimale dopo DEC: non valido. Previsti 1, 2 o 3 parametri separati da ;. " & ToString)
                    End Select
                End With

            ElseIf Format.StartsWith("LEN:", StringComparison.OrdinalIgnoreCase) Then
                Dim Val() As String = Format.Substring(4).Split(";")
                Dim Len As Integer
                Dim ValLen As String

                ' IConvertible values are measured through CStr, which uses the VB runtime's
                ' culture-aware conversion; other values are measured through ToString.
                Len = If(TypeOf ParamValue Is IConvertible, CStr(ParamValue), ParamValue.ToString).Length
                ' Conditions and results alternate in pairs. For "LEN:<=3;corto;>3;lungo" and
                ' "ABCD", Len is 4: "<=3" fails and ">3" matches, so the result is "lungo".
                ' Two-character operators are tested before "<", ">" and "=" so that "<=" is not
                ' read as "<". A bare number means equality, and no match returns "". Non-numeric
                ' limits make CInt throw.
                If Val.Length Mod 2 <> 0 AndAlso Val.Length > 0 Then
                    Throw New ArgumentException("Numero parametri modificatore LEN: non corretto. Atteso numero parametri pari")
                Else
                    For i As Integer = 0 To Val.Length - 2 Step 2
                        ValLen = Val(i).Trim
                        If ValLen.StartsWith(">=") Then
                            If Len < CInt(ValLen.Substring(2)) Then Continue For
                            Return Val(i + 1)
                        ElseIf ValLen.StartsWith("<=") Then
                            If Len > CInt(ValLen.Substring(2)) Then Continue For
                            Return Val(i + 1)
                        ElseIf ValLen.StartsWith("<>") OrElse ValLen.StartsWith("!=") Then
                            If Len = CInt(ValLen.Substring(2)) Then Continue For
                            Return Val(i + 1)
                        ElseIf ValLen.StartsWith(">") Then
                            If Len <= CInt(ValLen.Substring(1)) Then Continue For
                            Return Val(i + 1)
                        ElseIf ValLen.StartsWith("<") Then
                            If Len >= CInt(ValLen.Substring(1)) Then Continue For
                            Return Val(i + 1)
                        ElseIf ValLen.StartsWith("=") Then
                            If Len <> CInt(ValLen.Substring(1)) Then Continue For
                            Return Val(i + 1)
                        Else
                            If Len = CInt(ValLen) Then
                                Return Val(i + 1)
                            Else
                                Continue For
                            End If
                        End If
                    Next
                    Return ""
                End If

            ElseIf Format.StartsWith("STR:", StringComparison.OrdinalIgnoreCase) Then
                ' Arguments are start; length; mode. The first two must be numeric and are trimmed
                ' before use.
                Dim Val() As String = Format.Substring(4).Split(";")
                Val(0) = Val(0).Trim
                If Val(0) = "" OrElse Not IsNumeric(Val(0)) Then
                    Throw New ArgumentException("Primo parametro formatazione stringa non numerico dopo STR: (" & Val(0) & "). " & ToString())
                End If
                If Val.Length > 1 Then
                    Val(1) = Val(1).Trim
                    If Val(1) = "" OrElse Not IsNumeric(Val(1)) Then
                        Throw New ArgumentException("Secondo parametro formatazione stringa non numerico dopo STR: (" & Val(1) & "). " & ToString())
                    End If
                    If Val.Length > 2 Then
                        Val(2) = Val(2).Trim
                    End If
                End If

                Dim Str As String = ParamValue.ToString
                Select Case Val.Length
                    Case 3
                        'Punto di partenza; len; tipo
                        Dim StrStart As Integer = Val(0)
                        Dim StrLen As Integer = Val(1)
                        Dim StrType As String = Val(2).ToUpper.Trim
                        ' A negative start counts from the end and is clamped at 0. For "ABCDEFG",
                        ' STR:-3 starts at 7-3 = 4 and returns "EFG".
                        If StrStart < 0 Then
                            StrStart = Str.Length + StrStart
                            If StrStart < 0 Then StrStart = 0
                        End If
                        ' A negative length stops that many characters before the end. STR:1;-2 on
                        ' "ABCDEFG" gives StrLen 7-1-2 = 4, so the result is "BCDE".
                        If StrLen < 0 Then
                            StrLen = Str.Length - StrStart + StrLen
                            If StrLen < 0 Then StrLen = 0
                        End If

                        'Analizzo il tipo
                        If StrType = "WW" Or StrType = "WORDWRAP" Or StrType = "WRAP" Then    'Argomento wrappato
                            Dim Lines() As String = StringWordWrap(Str, StrLen)
                            If StrStart < Lines.Length Then
                                Return Lines(StrStart)
                            Else
                                Return ""
                            End If

                        ElseIf StrType = "ML" Or StrType = "MULTILINE" Then
                            'Argomento multi linea
                            Dim Lines() As String = Str.Split(vbCr)
                            For Ind As Integer = 0 To Lines.Length - 1
                                If Lines(Ind).StartsWith(vbLf) Then Lines(Ind) = Lines(Ind).Substring(1)
                            Next
                            If StrStart < Lines.Length Then
                                Str = Lines(StrStart)
                                If StrLen > 0 AndAlso Str.Length > StrLen Then
                                    Return Str.Substring(0, StrLen)
                                Else
                                    Return Str
                                End If
                            Else
                                Return ""
                            End If

                        Else
                            'Argomento come normali sottostringhe
                            If StrStart >= Str.Length Then
                                Return ""
                            ElseIf StrStart + StrLen < Str.Length Then
                                Return Str.Substring(StrStart, StrLen)
                            Else
                                Return Str.Substring(StrStart)
                            End If

                        End If

                    Case 2
                        'Punto di partenza; len
                        Dim StrStart As Integer = Val(0)
                        Dim StrLen As Integer = Val(1)
                        If StrStart < 0 Then
                            StrStart = Str.Length + StrStart
                            If StrStart < 0 Then StrStart = 0
                        End If
                        If StrLen < 0 Then
                            StrLen = Str.Length - StrStart + StrLen
                            If StrLen < 0 Then StrLen = 0
                        End If
                        If StrStart >= Str.Length Then
                            Return ""
                        ElseIf StrStart + StrLen < Str.Length Then
                            Return Str.Substring(StrStart, StrLen)
                        Else
                            Return Str.Substring(StrStart)
                        End If

                    ' Start only: STR:2 on "ABCDEFG" gives "CDEFG", and a start at or past the end
                    ' gives "".
                    Case 1
                        'Punto di partenza
                        Dim StrStart As Integer = Val(0)
                        If StrStart < 0 Then
                            StrStart = Str.Length + StrStart
                            If StrStart < 0 Then StrStart = 0
                        End If
                        If StrStart >= Str.Length Then
                            Return ""
                        Else
                            Return Str.Substring(StrStart)
                        End If

                    Case Else
                        Throw New ArgumentException("Numero parametri formattazione stringa dopo STR: non valido. Previsti 1, 2 o 3 parametri separati da ;. " & ToString)

                End Select


            Else
                ' Any other format is a .NET format string applied as "{0:fmt}" with the
                ' placeholder's culture; "N2" on 1234.5 under "en-US" gives "1,234.50".
                Return String.Format(New System.Globalization.CultureInfo(Culture), "{0:" & Format & "}", ParamValue)

            End If

        End Function

        ''' <summary>
        ''' Encoder names are case-insensitive, and an unknown name leaves the text unchanged. URL
        ''' uses Uri.EscapeDataString. The CRC variants checksum the bytes produced by
        ''' Encoding.Default, so the result depends on the platform's default encoding.
        ''' </summary>
        Public Function EncodeValue(ByVal StrValue As String) As String
            If Encoder Is Nothing OrElse Encoder = "" Then
                Return StrValue

            Else
                Select Case (If(Encoder, "")).ToUpper
                    Case "URL"
                        Return System.Uri.EscapeDataString(StrValue)
                    Case "HEX"
                        Return StringToHexString(StrValue, ByteArrayStringFormat.Hexadecimal, True)
                    Case "DEC"
                        Return StringToHexString(StrValue, ByteArrayStringFormat.Decimal, True)
                    Case "CRYPT"
                        Return Crypt.GetEncryptedString(StrValue, "PWS", False)
                    Case "CRC", "CRC16"
                        With New CRC.CRC16
                            Return Binary.GetHexStr(.GetBytes(System.Text.Encoding.Default.GetBytes(StrValue)))
                        End With
                    Case "CRC16CCITT"
                        With New CRC.CRC16CCITT
                            Return Binary.GetHexStr(.GetBytes(System.Text.Encoding.Default.GetBytes(StrValue)))
                        End With
                    Case "CRC16RFID"
                        With New CRC.CRC16RFID
                            Return Binary.GetHexStr(.GetBytes(System.Text.Encoding.Default.GetBytes(StrValue)))
                        End With
                    Case "CRC32"
                        With New CRC.CRC32
                            Return Binary.GetHexStr(.GetBytes(System.Text.Encoding.Default.GetBytes(StrValue)))
                        End With
                    Case "FILENAME"
                        ' StringClean is given the characters not allowed in Windows file names,
                        ' with "_" as the replacement.
                        Return StringClean(StrValue, True, True, "<>:""/\|?*", "_"c)
                    Case Else
                        Return StrValue
                End Select
            End If
        End Function

        ''' <summary>
        ''' Included in the messages of exceptions thrown by FormatValue to identify the
        ''' placeholder.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("Name: {0}, Format: {1}, FormatLen: {2}, NullValue: {3}, Pos.start: {4}, length: {5}", If(Name, "<NULL>"), If(Format, "<NULL>"), FormatLen, If(NullValue, "<NULL>"), PositionStart, Me.Length)
        End Function


    End Class

    ''' <summary>
    ''' EvaluationStart and EvaluationEnd bracket each Evaluate that actually expands; neither fires
    ''' when DontProcess is set.
    ''' </summary>
    Public Event EvaluationStart(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Raised once for each root name not found in the values collection; with UseCache on, the
    ''' answer is stored so later lookups do not raise it again.
    ''' </summary>
    Public Event ParamValueRequest(ByVal sender As Object, ByVal e As ParamValueRequestEventArgs)
    Public Event EvaluationEnd(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Shared by GetParamValue (reads and caching writes), ToString (its IsChanged flag) and the
    ''' AddParamValues helpers.
    ''' </summary>
    Private pParamValues As New ParamValuesCollection
    Private pDefinition As String
    ''' <summary>
    ''' Holds the last expanded text; Nothing means it must be rebuilt on the next ToString.
    ''' </summary>
    Private pFieldValueCache As String
    Public ReadOnly Options As New OptionsInfo
    ''' <summary>
    ''' Public field behind UseCache, so it can be changed either directly or through the property.
    ''' </summary>
    Public pUseCache As Boolean = True
    Private pDontProcess As Boolean = False

    Public Sub New()
    End Sub

    Public Sub New(ByVal FieldDefinition As String)
        Me.New()
        ' Goes through the Definition setter, so an "@opt:" or "@static:" header in the text takes
        ' effect here.
        Me.Definition = FieldDefinition
        pFieldValueCache = Nothing
    End Sub

    Public Sub New(ByVal FieldDefinition As String, ByVal Parameters As ParamValuesCollection)
        Me.New()
        Me.Definition = FieldDefinition
        ' The caller's collection object is kept, not copied, so later changes the caller makes to
        ' it set IsChanged and cause a fresh evaluation.
        Me.pParamValues = Parameters
        pFieldValueCache = Nothing
    End Sub

    Public Sub New(ByVal Parameters As ParamValuesCollection)
        pParamValues = Parameters
    End Sub

    ''' <summary>
    ''' Finds the next unescaped placeholder after the previous one. On success, ParamStart and
    ''' ParamLen hold its absolute position and full length, and Param holds its parsed body. Str is
    ''' ByRef because escape markers are removed from it in place. For "a\{b} {X}", the first "{" is
    ''' escaped and the string becomes "a{b} {X}"; the next search finds "{X}" at 5 with length 3.
    ''' </summary>
    Private Function FindParam(ByRef Str As String, ByRef ParamStart As Integer, ByRef ParamLen As Integer, ByRef Param As ParamDefinition) As Boolean
        Dim IsOK As Boolean = False
        Dim Pos As Integer = ParamStart + ParamLen - 1
        Dim ParamDef As String = ""
        Do
            If Pos >= Str.Length Then Exit Do
            IsOK = False
            ' The search starts at ParamStart + ParamLen. That is why Evaluate sets ParamLen to
            ' the length of the inserted text: delimiters inside substituted values are never
            ' expanded.
            Pos = Str.IndexOf(Options.ParamStart, Pos + 1)
            ' When no opener remains, IndexOf returns -1, so IsOK is set while ParamStart becomes
            ' -1, and the function returns False.
            If Pos > Options.EscapeModifier.Length - 1 AndAlso Str.Substring(Pos - Options.EscapeModifier.Length, Options.EscapeModifier.Length) = Options.EscapeModifier Then
                'Rimuovo il modificatore RID escape  dalla stringa dei parametri
                Str = (If(Pos <= Options.EscapeModifier.Length, "", Str.Substring(0, Pos - Options.EscapeModifier.Length))) & Options.ParamStart & If(Str.Length = Pos + Options.ParamStart.Length, "", Str.Substring(Pos + Options.ParamStart.Length))
                ' Pos moves back onto the literal opener, so the next iteration searches after it.
                Pos -= Options.EscapeModifier.Length
            Else
                IsOK = True
            End If
            ParamStart = Pos
        Loop While Not IsOK AndAlso Pos >= 0

        If IsOK And ParamStart >= 0 Then
            Try
                ParamDef = ""
                ' The closer is the first ParamEnd after the opener, so placeholders do not nest:
                ' "{a{b}}" gives the body "a{b".
                ParamLen = Str.IndexOf(Options.ParamEnd, ParamStart + Options.ParamStart.Length)
                If ParamLen = -1 Then
                    Throw New ArgumentException("Parametro non chiuso da " & Options.ParamEnd & " alla posizione " & ParamStart)
                End If
                ' Converts the closer's index into a length that covers both delimiters: an opener
                ' at 5 and a closer at 7 give 3.
                ParamLen = ParamLen - ParamStart + Options.ParamEnd.Length
                ParamDef = Str.Substring(ParamStart + Options.ParamStart.Length, ParamLen - Options.ParamStart.Length - Options.ParamEnd.Length)
                Param = New ParamDefinition(ParamDef, Options, ParamStart, ParamLen)

                Return True
            Catch ex As ArgumentException
                Throw
            Catch ex As Exception
                Throw New ApplicationException("ParamField parse error. Param definition: " & If(ParamDef, "NULL"), ex)
            End Try

        Else
            Return False
        End If


    End Function

    ''' <summary>
    ''' Converts string arguments to the declared parameter types by position. Enums are parsed by
    ''' name, trimmed and ignoring case; other types go through CTypeDynamic. Nothing means a call
    ''' with no arguments.
    ''' </summary>
    Private Shared Function GetObjParams(ByVal ParamTypes() As ParameterInfo, ByVal Params() As String) As Object()
        If Params Is Nothing Then Return Nothing

        Dim pType As Type

        If ParamTypes.Length < Params.Length Then
            Throw New ArgumentException("Specificati più parametri di quelli presenti (" & ParamTypes.Length & ")")
        Else
            Dim RetVal(Params.Length - 1) As Object
            For i As Integer = 0 To RetVal.Length - 1
                pType = ParamTypes(i).ParameterType
                'Gestione Enum
                If pType.IsEnum Then
                    RetVal(i) = [Enum].Parse(pType, Params(i).Trim, True)
                Else
                    RetVal(i) = CTypeDynamic(Params(i), pType)
                End If
            Next
            Return RetVal

        End If
    End Function

    ''' <summary>
    ''' Searches public instance and static members by name, ignoring case. A method or indexed
    ''' property is returned only when its parameter count equals the argument count, while a field
    ''' is returned at once. A candidate of any other kind ends the search with Nothing.
    ''' </summary>
    Private Shared Function GetMember(ByVal ObjType As Type, ByVal MemberName As String, ByVal Params() As String) As Reflection.MemberInfo
        Dim MI() As Reflection.MemberInfo = ObjType.GetMember(MemberName, Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public)
        Dim PI() As Reflection.ParameterInfo
        Dim ParamsLen As Integer
        If Params Is Nothing Then
            ParamsLen = 0
        Else
            ParamsLen = Params.Length
        End If

        'Cerco i membri corrispondi in termini di numero di parametri
        If MI IsNot Nothing AndAlso MI.Length > 0 Then
            For Each mm As Reflection.MemberInfo In MI
                Select Case mm.MemberType
                    Case Reflection.MemberTypes.Method
                        PI = CType(mm, Reflection.MethodInfo).GetParameters
                        If (If(PI Is Nothing, 0, PI.Length)) = ParamsLen Then Return mm

                    Case Reflection.MemberTypes.Property
                        PI = CType(mm, Reflection.PropertyInfo).GetIndexParameters
                        If (If(PI Is Nothing, 0, PI.Length)) = ParamsLen Then Return mm

                    Case Reflection.MemberTypes.Field
                        Return mm

                    Case Else
                        Return Nothing
                End Select
            Next
            Return Nothing
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Resolves one path segment against Obj. A trailing "[n]" is removed first and "(args)"
    ''' second, so "GetLines(1;2)[0]" calls GetLines with two arguments and then takes element 0 of
    ''' the result.
    ''' </summary>
    Private Function GetObjValue(ByVal Obj As Object, ByVal PartName As String) As Object
        If Obj Is Nothing Then Return Nothing
        Dim ObjType As Type = Obj.GetType
        Dim Mbr As MemberInfo
        'Gestione array
        Dim Index As Integer
        Dim MbrName As String
        Dim Params() As String = Nothing
        Dim BrktStart As Integer
        Dim FindItemKey As Boolean = False

        'Gestione indicizzazione Array/Lista
        BrktStart = PartName.IndexOf("[")
        If BrktStart > 0 AndAlso PartName.EndsWith("]") Then
            If Not Integer.TryParse(PartName.Substring(BrktStart + 1, PartName.Length - BrktStart - 2), Index) Then
                Throw New ArgumentException("Il valore tra parentesi quadre deve essere numerico.")
            End If
            PartName = PartName.Substring(0, BrktStart)
            FindItemKey = True
        End If

        'Gestione del passaggio di parametri
        BrktStart = PartName.IndexOf("(")
        If BrktStart > 0 AndAlso PartName.EndsWith(")") Then
            MbrName = PartName.Substring(BrktStart + 1, PartName.Length - BrktStart - 2).Trim
            If MbrName.Length > 0 Then
                ' SplitParametricString is given ";" as the separator and double quotes as
                ' delimiters; each piece is then trimmed and passed through StringDeApix.
                Params = SplitParametricString(MbrName, ";", """", """")
                'Operazione un po' onerosa, forse da ottimizzare (comunque in rari casi)
                For i As Integer = 0 To Params.Length - 1
                    Params(i) = StringDeApix(Params(i).Trim)
                Next
            End If
            PartName = PartName.Substring(0, BrktStart)
        End If

        'Accesso ai dati
        If ObjType Is GetType(DataRow) OrElse ObjType.IsSubclassOf(GetType(DataRow)) Then 'Controlli diretti
            If FindItemKey OrElse Params IsNot Nothing Then
                Throw New ArgumentException("Specificati parametri e/o accesso ad un elemento dell'array in un DataRow: non possibile")
            End If
            With CType(Obj, DataRow)
                If (.Table.Columns.Contains(PartName)) Then
                    If .IsNull(PartName) Then
                        Return Nothing
                    Else
                        Return .Item(PartName)
                    End If
                Else
                    Return Nothing
                End If
            End With

        ElseIf GetType(IDataReader).IsAssignableFrom(ObjType) Then 'Controlli diretti
            If FindItemKey OrElse Params IsNot Nothing Then
                Throw New ArgumentException("Specificati parametri e/o accesso ad un elemento dell'array in un oggetto IDataReader: non possibile")
            End If
            With CType(Obj, IDataReader)
                For i As Integer = 0 To .FieldCount - 1
                    If .GetName(i).Equals(PartName, StringComparison.OrdinalIgnoreCase) Then
                        Return .GetValue(i)
                    End If
                Next
                Return Nothing
            End With

        ElseIf ObjType.IsArray AndAlso ObjType.GetArrayRank = 1 Then

            If PartName.Equals("Item", StringComparison.OrdinalIgnoreCase) AndAlso FindItemKey Then
                'Richiamo del parametro Item()
                With CType(Obj, Array)
                    If Index < .Length Then
                        Return .GetValue(Index)
                    Else
                        Return Nothing
                    End If
                End With
            End If
        ElseIf GetType(IDictionary).IsAssignableFrom(ObjType) Then
            'se -NON- è stato specificato un indice tra [], e l'elemento esiste tra le chiari di un dizionario
            Dim Dic As IDictionary = CType(Obj, IDictionary)
            If Not FindItemKey AndAlso Dic.Contains(PartName) Then
                Return Dic(PartName)
            End If
        End If

        'Accesso basato su refection
        Mbr = GetMember(ObjType, PartName, Params)
        If Mbr IsNot Nothing Then
            Dim ResObj As Object
            Select Case Mbr.MemberType
                Case MemberTypes.Field
                    ResObj = CType(Mbr, FieldInfo).GetValue(Obj)
                Case MemberTypes.Property
                    With CType(Mbr, PropertyInfo)
                        ResObj = .GetValue(Obj, GetObjParams(.GetIndexParameters, Params))
                    End With
                Case MemberTypes.Method
                    With CType(Mbr, MethodInfo)
                        ResObj = .Invoke(Obj, GetObjParams(.GetParameters, Params))
                    End With
                Case Else
                    Throw New ApplicationException("Tipo membro " & Mbr.MemberType.ToString & " non gestito")
            End Select
            If ResObj Is Nothing Then Return Nothing

            ' The index applies to the member's result. For a DataRowCollection (as with
            ' "Rows[0]"), an out-of-range index gives Nothing. Arrays throw when out of bounds,
            ' and any other type throws.
            If FindItemKey Then
                'Richiamo del parametro Item()
                Dim t As Type = ResObj.GetType
                If t Is GetType(DataRowCollection) Then
                    With CType(ResObj, DataRowCollection)
                        If Index < 0 OrElse Index >= .Count Then
                            Return Nothing
                        Else
                            Return .Item(Index)
                        End If
                    End With
                ElseIf Not t.IsArray Then
                    Throw New ArgumentException("Specificato indice & " & Index & " ma non è un array.")
                Else
                    With CType(ResObj, Array)
                        If t.GetArrayRank > 1 Then
                            Throw New ArgumentException("Non supportati array multidimensionali")
                        ElseIf Index < .GetLowerBound(0) OrElse Index > .GetUpperBound(0) Then
                            Throw New ArgumentOutOfRangeException("Indice specificato " & Index & " al di fuori dell'intervallo consentito: " & _
                                    .GetLowerBound(0) & " - " & .GetUpperBound(0))
                        Else
                            Return .GetValue(Index)
                        End If
                    End With
                End If

            Else
                Return ResObj

            End If
        End If

        ' Also reached when no member matched, so an unknown name yields Nothing rather than an
        ' error.
        Return Nothing
    End Function


    ''' <summary>
    ''' Resolves "Root[i].Member.Member". The whole text is tried as a key first, so results cached
    ''' by earlier calls and keys that contain dots match directly. For "Order.Lines[0].Price",
    ''' "Order" is the root and "Lines[0]" and "Price" are resolved in turn by GetObjValue. All
    ''' errors are rethrown wrapped, with the full expression in the message.
    ''' </summary>
    Public Function GetParamValue(ByVal ParameterDefinition As String) As Object
        Dim Pos As Integer = ParameterDefinition.IndexOf(".")
        Dim MbrName As String
        Dim MbrVal As Object = Nothing
        Dim Index As Integer
        Dim ParamDefBackup As String = ParameterDefinition
        Dim IndexFound As Boolean = False
        Try
            If pParamValues.TryGetValue(ParameterDefinition, MbrVal) Then
                Return MbrVal
            End If

            If Pos > 0 Then
                MbrName = ParameterDefinition.Substring(0, Pos)
                ParameterDefinition = ParameterDefinition.Substring(Pos + 1)
            Else
                MbrName = ParameterDefinition
                ParameterDefinition = ""
            End If
            ' Only the root segment may carry an index here, and only when it ends with "]".
            Pos = MbrName.IndexOf("[")
            If Pos > 0 AndAlso MbrName.EndsWith("]") Then
                If Not Integer.TryParse(MbrName.Substring(Pos + 1, MbrName.Length - Pos - 2), Index) Then
                    Throw New ArgumentException("Il valore tra parentesi quadre deve essere numerico.")
                End If
                MbrName = MbrName.Substring(0, Pos)
                IndexFound = True

            End If

            If pParamValues.ContainsKey(MbrName) Then
                MbrVal = pParamValues(MbrName)
            Else
                'Richiedo il parametro
                Dim PM As New ParamValueRequestEventArgs(MbrName)
                RaiseEvent ParamValueRequest(Me, PM)
                MbrVal = PM.Value
                ' The root is stored even when no handler supplied a value; the Add marks the
                ' collection changed.
                If UseCache Then pParamValues.Add(MbrName, MbrVal)
            End If

            ' Control continues into the segment loop with the root value, indexed first if
            ' brackets were given.
            If Not IndexFound Then
                GoTo NextLoop
            ElseIf MbrVal.GetType.IsArray Then
                MbrVal = CType(MbrVal, Array).GetValue(Index)
                GoTo NextLoop
            Else
                Throw New ArgumentException(MbrName & " non è un array (utilizzato accesso a elemento [])")
            End If

            While (ParameterDefinition <> "")
                Pos = ParameterDefinition.IndexOf(".")
                If Pos > 0 Then
                    MbrName = ParameterDefinition.Substring(0, Pos)
                    ParameterDefinition = ParameterDefinition.Substring(Pos + 1)
                Else
                    MbrName = ParameterDefinition
                    ParameterDefinition = ""
                End If

                MbrVal = GetObjValue(MbrVal, MbrName)
                ' DBNull is normalized to Nothing, and the remaining segments are skipped.
                If MbrVal Is Nothing OrElse MbrVal Is DBNull.Value Then
                    MbrVal = Nothing
                    GoTo PostLoop
                End If
NextLoop:
            End While
PostLoop:

            'Verifico che siamo usciti perchè non erano + parametri e non perchè un membro del percorso è null
            If UseCache AndAlso Not pParamValues.ContainsKey(ParamDefBackup) Then pParamValues.Add(ParamDefBackup, MbrVal)

            Return MbrVal

        Catch ex As Exception
            Throw New ApplicationException("Errore valutazione parametro """ & ParamDefBackup & """: " & ex.Message, ex)
        End Try
    End Function


    ''' <summary>
    ''' With DontProcess set, the definition is copied unchanged and no events fire. Otherwise each
    ''' placeholder is replaced inside pFieldValueCache, which is also the string FindParam rewrites
    ''' when it removes escapes. For "Ciao {Nome}!" with Nome = "Ana", the placeholder at 5 of
    ''' length 6 becomes "Ciao Ana!", and ParamLen 3 makes the next search start at 8.
    ''' </summary>
    Public Sub Evaluate()
        Dim ParamPos As Integer = 0
        Dim ParamLen As Integer
        Dim Param As ParamDefinition = Nothing
        Dim ParamValue As Object
        Dim StrValue As String
        If DontProcess Then
            pFieldValueCache = Definition
            Return
        End If

        RaiseEvent EvaluationStart(Me, New EventArgs)

        pFieldValueCache = pDefinition
        Do While (FindParam(pFieldValueCache, ParamPos, ParamLen, Param))
            ParamValue = GetParamValue(Param.Name)
            StrValue = Param.FormatValue(ParamValue, Options)
            StrValue = Param.EncodeValue(StrValue)
            pFieldValueCache = pFieldValueCache.Substring(0, ParamPos) & StrValue & pFieldValueCache.Substring(ParamPos + ParamLen)
            ParamLen = StrValue.Length
        Loop

        RaiseEvent EvaluationEnd(Me, New EventArgs)

    End Sub

    Public Property DontProcess() As Boolean
        Get
            Return pDontProcess
        End Get
        Set(ByVal value As Boolean)
            pDontProcess = value
        End Set
    End Property


    ''' <summary>
    ''' Parses the placeholders without evaluating them, working on a copy so escape removal leaves
    ''' Definition untouched. FindParam's full length moves each search past the previous closer,
    ''' and positions refer to the copy after escapes are removed.
    ''' </summary>
    Public ReadOnly Property ParamDefinitions() As List(Of ParamDefinition)
        Get
            Dim Pos As Integer = 0
            Dim Len As Integer
            Dim Param As ParamDefinition = Nothing
            Dim LstParam As New List(Of ParamDefinition)
            Dim Def As String = Definition
            While FindParam(Def, Pos, Len, Param)
                LstParam.Add(Param)
            End While
            Return LstParam
        End Get
    End Property

#Region "ParamValues come proprietà"

    <Obsolete("Meglio aggiungere il dizionario a ParamValues e usare la sintassi {Dictionary.NomeCampo}")> _
    Public Sub AddParamValues(ByVal Dictionary As IDictionary)
        For Each Key As String In Dictionary.Keys
            If Not ParamValues.ContainsKey(Key) Then
                ParamValues.Add(Key, Dictionary(Key))
            End If
        Next
    End Sub

    Public Sub AddParamValues(ByVal DataReader As IDataReader)
        AddParamValues(DataReader, "")
    End Sub

    ''' <summary>
    ''' Copies the fields of the current record, so the reader must already be on a row. With the
    ''' prefix "R_" and the column "Id" the key is "R_Id". DBNull is stored as is, and FormatValue
    ''' treats it as null.
    ''' </summary>
    Public Sub AddParamValues(ByVal DataReader As IDataReader, ByVal KeyPrefix As String)
        For i As Integer = 0 To DataReader.FieldCount - 1
            Dim Key As String = KeyPrefix & DataReader.GetName(i)
            Dim Val As Object = DataReader.GetValue(i)
            If Not ParamValues.ContainsKey(Key) Then
                ParamValues.Add(Key, Val)
            End If

        Next
    End Sub

    <Obsolete("Meglio aggiungere il DataRow a ParamValues e usare la sintassi {DR.NomeCampo}")>
    Public Sub AddParamValues(ByVal DataRow As DataRow)

        Dim Cols As DataColumnCollection = DataRow.Table.Columns
        For iCol As Integer = 0 To Cols.Count - 1
            Dim Key As String = Cols(iCol).ColumnName
            Dim Val As Object = DataRow(iCol)
            If Not ParamValues.ContainsKey(Key) Then
                ParamValues.Add(Key, Val)
            End If
        Next
        Cols = Nothing
    End Sub

    <Obsolete("Meglio aggiungere il DataRow a ParamValues e usare la sintassi {DR.NomeCampo}")>
    Public Sub AddParamValues(ByVal DataRow As DataRow, ByVal KeyPrefix As String)
        Dim Cols As DataColumnCollection = DataRow.Table.Columns
        For iCol As Integer = 0 To Cols.Count - 1
            Dim Key As String = KeyPrefix & Cols(iCol).ColumnName
            Dim Val As Object = DataRow(iCol)
            If Not ParamValues.ContainsKey(Key) Then
                ParamValues.Add(Key, Val)
            End If
        Next
        Cols = Nothing
    End Sub

    ''' <summary>
    ''' The setter clears the cached text, so the next ToString evaluates again against the new
    ''' collection.
    ''' </summary>
    Public Property ParamValues() As ParamValuesCollection
        Get
            Return pParamValues
        End Get
        Set(ByVal stringDictionary As ParamValuesCollection)
            pFieldValueCache = Nothing
            pParamValues = stringDictionary
        End Set
    End Property

#End Region

    Public Property Definition() As String
        Get
            Return pDefinition
        End Get
        Set(ByVal Value As String)
            pFieldValueCache = Nothing
            If Value.StartsWith("@opt:", StringComparison.CurrentCultureIgnoreCase) Then
                Dim ps = Value.IndexOf("@def:", 5, StringComparison.CurrentCultureIgnoreCase)
                ' IndexOf returns -1 when "@def:" is missing; an index of 5 means nothing stands
                ' between the two headers.
                If ps < 5 Then
                    Throw New ArgumentException("Se si specifica l'opzione ""@opt:"" nella definizione del parametro la definizione che segue deve iniziare con @def:")
                ElseIf ps = 5 Then
                    Throw New ArgumentException("Non è possibile specificare ""@opt:"" nella definizione del parametro senza alcun valore")
                Else
                    'Recupero la parte della definizione con le opzioni
                    Dim Opts() As String = Value.Substring(5, ps - 5).Split(",")
                    Value = Value.Substring(ps + 5)
                    For Each Opt As String In Opts
                        'Trasformo le opzioni nel formato nome=Valore
                        ps = Opt.IndexOf("=")
                        If ps <= 0 Then
                            Throw New ArgumentException(String.Format("Specificata opzione ""{0}"" non valida. Ogni opzione deve essere formata da nome=valore", Opt))
                        End If
                        Dim OptName As String = Opt.Substring(0, ps).Trim
                        Dim OptVal As String = Opt.Substring(ps + 1).Trim
                        Select Case OptName.ToUpper
                            Case "PARAMSTART", "STA"
                                Me.Options.ParamStart = OptVal
                            Case "PARAMEND", "END"
                                Me.Options.ParamEnd = OptVal
                            Case "FORMATMODIFIERSTART", "FORMATSTART", "FRMSTA"
                                Me.Options.FormatModifierStart = OptVal
                            Case "FORMATMODIFIEREND", "FORMATEND", "FRMEND"
                                Me.Options.FormatModifierEnd = OptVal
                            Case "ESCAPEMODIFIER", "ESCAPE", "ESC"
                                Me.Options.EscapeModifier = OptVal
                            Case "NULLMODIFIERSEPARATOR", "NULLSEPARATOR", "NULL"
                                Me.Options.NullModifierSeparator = OptVal
                            Case "ENCODERMODIFIERSEPARATOR", "ENCODERSEPARATOR", "ENC"
                                Me.Options.EncoderModifierSeparator = OptVal
                            Case "USERPARAMSTART", "USERSTART", "USRSTA"
                                Me.Options.UserParamStart = OptVal
                            Case "USERPARAMEND", "USEREND", "USREND"
                                Me.Options.UserParamEnd = OptVal
                            Case Else
                                Throw New ArgumentException(String.Format("Specificata opzione ""{0}"" che non corrisponde ad alcuna opzione", Opt))
                        End Select
                    Next Opt
                End If
            ElseIf Value.StartsWith("@static:", StringComparison.CurrentCultureIgnoreCase) Then
                ' This setter never clears DontProcess, so a later plain definition on the same
                ' instance still stays unexpanded.
                DontProcess = True
                Value = Value.Substring(8)
            End If
            pDefinition = Value
        End Set
    End Property

    <Obsolete("Usare ToString()")>
    Public ReadOnly Property Value() As String
        Get
            Return Me.ToString
        End Get
    End Property

    ''' <summary>
    ''' When False, neither roots nor full paths are stored, so every evaluation resolves them again
    ''' and may raise ParamValueRequest again.
    ''' </summary>
    Public Property UseCache() As Boolean
        Get
            Return pUseCache
        End Get
        Set(ByVal Value As Boolean)
            pUseCache = Value
        End Set
    End Property

    ''' <summary>
    ''' Evaluate stores resolved values in the collection, which sets IsChanged; resetting the flag
    ''' after Evaluate keeps those writes from forcing a new evaluation on the next call.
    ''' </summary>
    Public Overrides Function ToString() As String
        If pFieldValueCache Is Nothing OrElse (pParamValues IsNot Nothing AndAlso pParamValues.IsChanged) Then
            Evaluate()
            If pParamValues IsNot Nothing Then pParamValues.ResetIsChanged()
        End If
        Return pFieldValueCache
    End Function

    ''' <summary>
    ''' Builds a throw-away instance; keys that differ only in case count as duplicates, and the
    ''' collection's Add throws on them.
    ''' </summary>
    Public Overloads Shared Function Eval(ByVal Definition As String, ByVal ParamArray Params() As Param) As String
        With New ParamField(Definition)
            For Each P As Param In Params
                .ParamValues.Add(P.Key, P.Value)
            Next
            Return .ToString
        End With
    End Function

    ''' <summary>
    ''' Immutable key/value pair used only to pass values to Eval.
    ''' </summary>
    Public Class Param
        Public ReadOnly Key As String
        Public ReadOnly Value As Object

        Sub New(ByVal Key As String, ByVal Value As Object)
            Me.Key = Key
            Me.Value = Value
        End Sub

    End Class

End Class
