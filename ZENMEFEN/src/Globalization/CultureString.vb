Imports System.Collections.ObjectModel, System.Globalization
Imports System.Threading.Thread

Namespace Localization
    ''' <summary>Represent a Culture-dependent string.</summary>
    Public Class CultureString
        ''' <summary>Represent a Culture-dependent string.</summary>
        ''' <param name="Culture">The culture</param>
        ''' <param name="Value">The localized string</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal Culture As CultureInfo, ByVal Value As String)
            ' Culture is a ReadOnly field set only in the constructors, so the key
            ' LocalizableString derives from it cannot change while the item is in the collection.
            ' Value stays writable because it is not part of the key.
            Me.Culture = Culture
            Me.Value = Value
        End Sub
        ''' <summary>Represent a Culture-dependent string (without creating a CultureInfo object)</summary>
        ''' <param name="CultureName">The culture name. Pass "", "Default", "Invariant" or "-" for Invariant Culture</param>
        ''' <param name="Value">The localized string</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal CultureName As String, ByVal Value As String)
            ' Appending "" turns Nothing into "", and ToUpper makes the four invariant aliases
            ' case-insensitive, so "default" and "Invariant" both give
            ' CultureInfo.InvariantCulture.
            Select Case (CultureName & "").ToUpperInvariant
                Case "", "DEFAULT", "INVARIANT", "-"
                    Culture = CultureInfo.InvariantCulture
                Case Else
                    ' Any other name goes to GetCultureInfo, which throws CultureNotFoundException
                    ' for a name it does not know.
                    Culture = CultureInfo.GetCultureInfo(CultureName)
            End Select
            Me.Value = Value
        End Sub
        ''' <summary>The culture</summary>
        ''' <remarks></remarks>
        Public ReadOnly Culture As CultureInfo
        ''' <summary>The localized string</summary>
        ''' <remarks></remarks>
        Public Value As String
        Public Overrides Function ToString() As String
            Return Value
        End Function
    End Class
    ''' <summary>Represent a Culture-dependent string collection</summary>
    ''' <remarks></remarks>
    Public Class LocalizableString
        Inherits KeyedCollection(Of CultureInfo, CultureString)
        ''' <summary>Represent a Culture-dependent string collection</summary>
        ''' <remarks></remarks>
        Public Sub New()

        End Sub
        ''' <summary>Represent a Culture-dependent string collection using the "Invariant" Culture</summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal Str As String)
            ' The single string is stored under the invariant culture. GetValue reaches it only
            ' after exact and same-language matches fail.
            Add(New CultureString("", Str))
        End Sub
        ''' <summary>Represent a Culture-dependent string collection</summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal ParamArray CultureStrings() As CultureString)
            ' Items are added in order. A second item for a culture already present makes
            ' KeyedCollection throw ArgumentException, and the earlier items stay added.
            For Each C As CultureString In CultureStrings
                Add(C)
            Next
        End Sub
        ''' <summary>Load a culture-dependent string collection from a string</summary>
        ''' <param name="Str">Serialization format:
        ''' <cultName1>&lt;COMMA&gt;"<string1>" &lt;SEPARATOR1&gt; <cultName2>&lt;COMMA&gt;"<string2>" &lt;SEPARATOR1&gt; ...
        ''' </param>
        ''' <remarks>This function is thought to be used with data that was previously serialized
        ''' using the "Serialize" function of this class.</remarks>
        Public Shared Function Deserialize(ByVal Str As String, Optional ByVal ItemsSeparator As String = "|", Optional FieldsSeparator As String = ";") As LocalizableString
            Dim Result As New LocalizableString
            Result.AddSerializedString(Str, ItemsSeparator, FieldsSeparator)
            Return Result
        End Function
        ''' <summary>Add a set/s of items from the specified StringEx</summary>
        ''' <param name="ItemsSeparator">The string that separate items</param>
        ''' <param name="FieldsSeparator">The string that separate fields for each item</param>
        ''' <remarks>If ItemsSeparator and FieldsSeparator are equals, it access the StringEx as a list
        ''' composed by a sequense of the following items<para></para>
        ''' <CultureName1>;"<String1>";<CultureName2>;"<String2>";...</remarks>
        Public Sub AddSerializedString(ByVal Str As String, Optional ByVal ItemsSeparator As String = "|", Optional FieldsSeparator As String = ";")
            ' When both separators are equal, this first split already yields culture and value as
            ' separate entries, so the list is read as alternating culture, value pairs.
            Dim SplittedValue() As String = SHA.SplitParametricString(Str, ItemsSeparator, """", """")
            If ItemsSeparator = FieldsSeparator Then
                ' An odd count is rejected before any item is added.
                If SplittedValue.Length Mod 2 <> 0 Then Throw New ArgumentException("The input string items must be a pair number if ItemsSeparator is equal to FieldsSeparator. Example: <culture1>;""<string1>"";<culture2>;""<string2>""")
                For Index As Integer = 0 To SplittedValue.Length - 2 Step 2
                    Dim CultureName As String = SplittedValue(Index)
                    ' Surrounding quotes are removed only when present at both ends; unquoted
                    ' cultures and values are taken as they are.
                    If CultureName.StartsWith("""") AndAlso CultureName.EndsWith("""") Then SplittedValue(Index) = CultureName.Substring(1, CultureName.Length - 2)
                    CultureName = Nothing
                    Dim Value As String = SplittedValue(Index + 1)
                    If Value.StartsWith("""") AndAlso Value.EndsWith("""") Then SplittedValue(Index + 1) = Value.Substring(1, Value.Length - 2)
                    Value = Nothing
                    Add(SplittedValue(Index), SplittedValue(Index + 1))
                Next
                Return
            End If
            Dim SplittedValue2() As String
            For Each Item As String In SplittedValue
                SplittedValue2 = SHA.SplitParametricString(Item, FieldsSeparator, """", """")
                ' Each item must split into exactly a culture and a value. A bad item throws after
                ' earlier items were already added, which leaves the collection partly filled.
                If SplittedValue2.Length <> 2 Then Throw New ArgumentException("The input string item """ & Item & """ doesn't have two fields separated by the specified separator """ & FieldsSeparator & """")
                Dim Culture As String = SplittedValue2(0)
                If Culture.StartsWith("""") AndAlso Culture.EndsWith("""") Then SplittedValue2(0) = Culture.Substring(1, Culture.Length - 2)
                Culture = Nothing
                Dim Value As String = SplittedValue2(1)
                If Value.StartsWith("""") AndAlso Value.EndsWith("""") Then SplittedValue2(1) = Value.Substring(1, Value.Length - 2)
                Value = Nothing
                Add(SplittedValue2(0), SplittedValue2(1))
            Next
        End Sub
        ''' <summary>Serialize the LocalizableString to a string</summary>
        ''' <param name="ItemsSeparator">The separator to use when serializing items one by one</param>
        ''' <param name="FieldsSeparator">The separator to use when trasforming an item in a couple culturename;string</param>
        ''' <remarks>Examples<para></para>
        ''' By default (FieldsSeparator = ";" e ItemsSeparator = "|")
        ''' <cultName1>;"<string1>"|<cultName2>;"<string2#1>"|<cultName2>;"<string2#2>"|...
        ''' By using FieldsSeparator="," e ItemsSeparator="/"
        ''' <cultName1>,"<string1>"/<cultName2>,"<string2#1>"/<cultName2>,"<string2#2>"/...
        ''' Only if FieldsSeparator is equals to ItemsSeparator the string is treated as a list
        ''' <cultName1>;"<string1>";<cultName2>;"<string2#1>";<cultName2>;"<string2#2>";...</remarks>
        Public Function Serialize(Optional ByVal ItemsSeparator As String = "|", Optional FieldsSeparator As String = ";") As String
            Dim SB As New Text.StringBuilder
            For Each S As CultureString In Me
                If SB.Length > 0 Then SB.Append(ItemsSeparator)
                ' With the default separators, it "Ciao" and en "Hello" give it;"Ciao"|en;"Hello".
                ' The invariant culture's Name is "", so its item is written as ;"text", and
                ' reading "" back maps to the invariant culture again.
                SB.AppendFormat("{0}{1}""{2}""", S.Culture.Name, FieldsSeparator, S.Value)
            Next
            Return SB.ToString
        End Function
        ''' <summary>Add a localized string</summary>
        ''' <param name="Culture">The culture</param>
        ''' <param name="Value">The localized string</param>
        ''' <remarks></remarks>
        Public Overloads Sub Add(ByVal Culture As CultureInfo, ByVal Value As String)
            MyBase.Add(New CultureString(Culture, Value))
        End Sub
        ''' <summary>Add a localized string</summary>
        ''' <param name="Culture">The culture name. Pass "", "Default", "Invariant" </param>
        ''' <param name="Value">The localized string</param>
        ''' <remarks></remarks>
        Public Overloads Sub Add(ByVal Culture As String, ByVal Value As String)
            MyBase.Add(New CultureString(Culture, Value))
        End Sub

        ''' <summary>
        ''' Items are keyed by the CultureInfo object, so the indexer and Contains look up by
        ''' CultureInfo, while GetValue below compares culture names.
        ''' </summary>
        Protected Overrides Function GetKeyForItem(ByVal item As CultureString) As CultureInfo
            Return item.Culture
        End Function
        ''' <summary>Get a "culturalized" string based on the passed culture.</summary>
        ''' <param name="Culture">The desired culture.<para>Pass Nothing to use the current UI culture or
        ''' Pass "CultureInfo.InvariantCulture" to use the invariant culture </para></param>
        ''' <remarks>If the desired culture is not found, fall back to the current parent culture;
        ''' if not found fall back to invariant culture version; if not found fall back to English
        ''' version</remarks>
        Public Overloads Function GetValue(ByVal Culture As CultureInfo) As String
            If Culture Is Nothing Then Culture = CurrentThread.CurrentUICulture
            ' Fallback order is: exact name, then same language, then invariant, then "en", then
            ' any name starting with "en", then the first item. An empty collection gives "".
            For Each Item As CultureString In Me
                If Item.Culture.Name = Culture.Name Then Return Item.Value
            Next
            ' A specific culture such as "de-CH" falls back to the neutral "de". Only the text
            ' before the first hyphen is kept, so "zh-Hans-CN" gives "zh".
            Dim Index As Integer = Culture.Name.IndexOf("-")
            If Index > -1 Then
                Dim NationCultureName As String = Culture.Name.Substring(0, Index)
                For Each Item As CultureString In Me
                    If Item.Culture.Name = NationCultureName Then Return Item.Value
                Next
            Else
                Dim BaseCultureName As String = Culture.Name & "-"
                For Each Item As CultureString In Me
                    ' For a neutral culture, the first item in insertion order whose name starts
                    ' with the same text is used, for example "pt-BR" for "pt".
                    If Item.Culture.Name.StartsWith(BaseCultureName) Then Return Item.Value
                Next
            End If
            'Cerca la cultura invariante
            For Each Item As CultureString In Me
                ' The invariant culture is the one whose Name is "".
                If Item.Culture.Name = "" Then Return Item.Value
            Next
            'Cerca quella inglese
            For Each Item As CultureString In Me
                If Item.Culture.Name = "en" Then Return Item.Value
            Next
            'Cerca quella generica inglese
            For Each Item As CultureString In Me
                If Item.Culture.Name.StartsWith("en") Then Return Item.Value
            Next
            'Ritorna la prima se le culture non sono soddisfatte
            Return If(Count > 0, Item(0).Value, "")
        End Function
        ''' <summary>Get a "culturalized" string based on the current thread UI culture.</summary>
        ''' <remarks></remarks>
        Public Overloads Function GetValue() As String
            ' This uses the UI culture, whereas XSlator falls back to the thread's CurrentCulture.
            Return GetValue(CurrentThread.CurrentUICulture)
        End Function

        Public Overrides Function ToString() As String
            Return GetValue()
        End Function

        ''' <summary>
        ''' The operator is Narrowing, so with Option Strict On it needs an explicit CType. A
        ''' Nothing argument throws here because ToString is called on it.
        ''' </summary>
        Public Shared Shadows Narrowing Operator CType(ByVal Str As LocalizableString) As String
            Return Str.ToString
        End Operator
        ''' <summary>
        ''' A plain string becomes a collection holding only an invariant-culture item.
        ''' </summary>
        Public Shared Shadows Narrowing Operator CType(ByVal Str As String) As LocalizableString
            Return New LocalizableString(Str)
        End Operator
    End Class

End Namespace
