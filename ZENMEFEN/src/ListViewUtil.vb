''' <summary>
''' Bridges DataRow data and WinForms ListView controls: it finds items by their Tag or by the text
''' of their leading cells, builds items from named DataRow fields, and sizes columns to fit their
''' content. The Add methods forward to the matching Insert methods with Integer.MaxValue, which the
''' Insert methods treat as "append" rather than as a position. Cell text comes from FormatField,
''' which picks a format either from the shared format fields by the value's runtime type or from a
''' caller-given format per column. Items built by the plain row methods carry the DataRow itself as
''' Tag, which the Object overloads of the find methods can match by reference.
''' </summary>
Public Class ListViewUtil
    ''' <summary>
    ''' Applied by FormatField to Int16, Int32, Int64 and Byte values; "N0" groups thousands with no
    ''' decimals in the current culture, so 1234567 shows as 1,234,567 under en-US.
    ''' </summary>
    Public Shared IntNumberFormats As String = "N0"
    ''' <summary>
    ''' Format for Single, Double and Decimal values; left empty, FormatField falls back to CStr for
    ''' them.
    ''' </summary>
    Public Shared DecNumberFormats As String = ""
    ''' <summary>
    ''' Format for DateTime values; empty or Nothing means CStr is used instead.
    ''' </summary>
    Public Shared DateFormats As String = ""

#Region "Find"
    ''' <summary>
    ''' Linear scan that returns the first item whose Tag converts with CInt to the given number, or
    ''' Nothing. A Tag of Nothing converts to 0 and so matches Tag 0; a Tag that CInt can't convert
    ''' raises an exception mid-scan.
    ''' </summary>
    Public Shared Function FindListViewItemByTag(ByVal ListView As ListView, ByVal Tag As Integer) As ListViewItem
        For Each IT As ListViewItem In ListView.Items
            If CInt(IT.Tag) = Tag Then Return IT
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Compares with CStr and VB string equality, under which a Nothing Tag equals the empty
    ''' string; integer tags compare by their text, so Tag 5 matches "5".
    ''' </summary>
    Public Shared Function FindListViewItemByTag(ByVal ListView As ListView, ByVal Tag As String) As ListViewItem
        For Each IT As ListViewItem In ListView.Items
            If CStr(IT.Tag) = Tag Then Return IT
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Chosen for arguments that are neither Integer nor String, such as a DataRow stored by
    ''' InsertDataRow; Is compares references, so a separately boxed value equal to a Tag does not
    ''' match.
    ''' </summary>
    Public Shared Function FindListViewItemByTag(ByVal ListView As ListView, ByVal Tag As Object) As ListViewItem
        For Each IT As ListViewItem In ListView.Items
            If IT.Tag Is Tag Then Return IT
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Same matching rules as the item overloads, but returns the zero-based position counted
    ''' during enumeration, or -1 when nothing matches.
    ''' </summary>
    Public Shared Function FindListViewIndexByTag(ByVal ListView As ListView, ByVal Tag As Integer) As Integer
        Dim IDX As Integer = 0
        For Each IT As ListViewItem In ListView.Items
            If CInt(IT.Tag) = Tag Then Return IDX
            IDX += 1
        Next
        Return -1
    End Function
    Public Shared Function FindListViewIndexByTag(ByVal ListView As ListView, ByVal Tag As String) As Integer
        Dim IDX As Integer = 0
        For Each IT As ListViewItem In ListView.Items
            If CStr(IT.Tag) = Tag Then Return IDX
            IDX += 1
        Next
        Return -1
    End Function
    Public Shared Function FindListViewIndexByTag(ByVal ListView As ListView, ByVal Tag As Object) As Integer
        Dim IDX As Integer = 0
        For Each IT As ListViewItem In ListView.Items
            If IT.Tag Is Tag Then Return IDX
            IDX += 1
        Next
        Return -1
    End Function


    ''' <summary>
    ''' Returns the index of the first item whose leading cells equal the given strings position by
    ''' position: SubItemsToMatch(0) is compared with the item text (SubItems(0)),
    ''' SubItemsToMatch(1) with the first subitem, and so on. Each item scanned must have at least
    ''' as many cells as there are search terms. With no terms the inner loop never runs, so index 0
    ''' is returned, or -1 if the list is empty.
    ''' </summary>
    Public Shared Function SearchListView(ByVal ListView As ListView, ByVal TrimSearch As Boolean, ByVal ParamArray SubItemsToMatch() As String) As Integer
        For IDX = 0 To ListView.Items.Count - 1
            Dim LI As ListViewItem = ListView.Items(IDX)
            Dim SubItems As ListViewItem.ListViewSubItemCollection = LI.SubItems
            Dim Match As Boolean = True
            For ID = 0 To SubItemsToMatch.Length - 1
                ' TrimSearch trims both the term and the cell before comparing, so " Bob" matches
                ' "Bob ".
                If TrimSearch Then
                    If SubItemsToMatch(ID).Trim <> SubItems(ID).Text.Trim Then
                        Match = False
                        Exit For
                    End If
                Else
                    If SubItemsToMatch(ID) <> SubItems(ID).Text Then
                        Match = False
                        Exit For
                    End If
                End If
            Next
            ' Match stays True only if no term differed; Exit For leaves just the inner loop, so
            ' the scan goes on with the next item.
            If Match Then Return IDX
        Next
        Return -1
    End Function
#End Region


#Region "Add & Insert"
    ''' <summary>
    ''' Turns a field value into cell text: DBNull and Nothing become NullText, strings pass
    ''' through, and other values use the shared format chosen by their exact runtime type. Types
    ''' not listed, such as Boolean or UInt32, get no format and go through CStr. Example: an Int32
    ''' of 1500 with IntNumberFormats "N0" becomes "1,500" under en-US.
    ''' </summary>
    Private Shared Function FormatField(ByVal Value As Object, ByVal NullText As String) As String
        If Value Is DBNull.Value OrElse Value Is Nothing Then Return NullText
        Dim FF As String
        ' Select Case compares Type objects for equality, so only these exact types match; nothing
        ' is matched by base type.
        Select Case Value.GetType
            Case GetType(String)
                Return Value
            Case GetType(DateTime)
                FF = DateFormats
            Case GetType(Int16), GetType(Int32), GetType(Int64), GetType(Byte)
                FF = IntNumberFormats
            Case GetType(Single), GetType(Double), GetType(Decimal)
                FF = DecNumberFormats
            Case Else
                FF = ""
        End Select
        ' The format is spliced into a composite format item, so "N0" yields "{0:N0}".
        If FF Is Nothing OrElse FF = "" Then
            Return CStr(Value).Trim
        Else
            Return String.Format("{0:" & FF & "}", Value).Trim
        End If
    End Function
    ''' <summary>
    ''' Used by the FieldFormats overloads: the caller's format applies whatever the value's type,
    ''' and an empty or Nothing format falls back to CStr.
    ''' </summary>
    Private Shared Function FormatField(ByVal Value As Object, ByVal Format As String, ByVal NullText As String) As String
        If Value Is DBNull.Value OrElse Value Is Nothing Then Return NullText
        If Format Is Nothing OrElse Format = "" Then
            Return CStr(Value).Trim
        Else
            Return String.Format("{0:" & Format & "}", Value).Trim
        End If
    End Function

    ''' <summary>
    ''' Append form: Integer.MaxValue is the sentinel that InsertDataRow turns into Items.Add.
    ''' </summary>
    Public Shared Function AddDataRow(ByVal ListView As ListView, ByVal DR As DataRow, ByVal NullText As String, ByVal ParamArray FieldNames() As String) As ListViewItem
        Return InsertDataRow(ListView, Integer.MaxValue, DR, NullText, FieldNames)
    End Function
    ''' <summary>
    ''' Pairs FieldNames(i) with FieldFormats(i); when two arrays are passed, overload resolution
    ''' picks this form over the ParamArray one.
    ''' </summary>
    Public Shared Function AddDataRow(ByVal ListView As ListView, ByVal DR As DataRow, ByVal NullText As String, ByVal FieldNames() As String, ByVal FieldFormats() As String) As ListViewItem
        Return InsertDataRow(ListView, Integer.MaxValue, DR, NullText, FieldNames, FieldFormats)
    End Function
    ''' <summary>
    ''' Like AddDataRow, but the item's Tag comes from the TagFieldName column instead of the row
    ''' itself.
    ''' </summary>
    Public Shared Function AddDataRowTagValue(ByVal ListView As ListView, ByVal DR As DataRow, ByVal TagFieldName As String, ByVal NullText As String, ByVal ParamArray FieldNames() As String) As ListViewItem
        Return InsertDataRowTagValue(ListView, Integer.MaxValue, DR, TagFieldName, NullText, FieldNames)
    End Function
    Public Shared Function AddDataRowTagValue(ByVal ListView As ListView, ByVal DR As DataRow, ByVal TagFieldName As String, ByVal NullText As String, ByVal FieldNames() As String, ByVal FieldFormats() As String) As ListViewItem
        Return InsertDataRowTagValue(ListView, Integer.MaxValue, DR, TagFieldName, NullText, FieldNames, FieldFormats)
    End Function

    ''' <summary>
    ''' Builds one item from DR: FieldNames(0) fills the item text and each further name adds a
    ''' subitem, so names map to columns by position. A Nothing row adds nothing and returns
    ''' Nothing; an empty name list adds an item with empty text. Each name must be a column of DR's
    ''' table, since DR(name) looks it up.
    ''' </summary>
    Public Shared Function InsertDataRow(ByVal ListView As ListView, ByVal InsertIndex As Integer, ByVal DR As DataRow, ByVal NullText As String, ByVal ParamArray FieldNames() As String) As ListViewItem
        If DR Is Nothing Then Return Nothing

        Dim NewLI As New ListViewItem
        ' Keeping the whole row as Tag lets callers read other fields later and find the item
        ' again with FindListViewItemByTag(Object) by passing the same row.
        NewLI.Tag = DR
        If FieldNames.Length > 0 Then
            NewLI.Text = FormatField(DR(FieldNames(0)), NullText).Trim
        End If
        If FieldNames.Length > 1 Then
            For ID As Integer = 1 To FieldNames.Length - 1
                NewLI.SubItems.Add(FormatField(DR(FieldNames(ID)), NullText).Trim)
            Next
        End If

        ' Any other index goes to Items.Insert, which accepts 0 through Items.Count;
        ' Integer.MaxValue can never be a real position.
        If InsertIndex = Integer.MaxValue Then
            ListView.Items.Add(NewLI)
        Else
            ListView.Items.Insert(InsertIndex, NewLI)
        End If

        Return NewLI
    End Function
    Public Shared Function InsertDataRow(ByVal ListView As ListView, ByVal InsertIndex As Integer, ByVal DR As DataRow, ByVal NullText As String, ByVal FieldNames() As String, ByVal FieldFormats() As String) As ListViewItem
        If DR Is Nothing Then Return Nothing

        ' Checked before any item is built, so a length mismatch leaves the ListView unchanged.
        If FieldNames.Length <> FieldFormats.Length Then Throw New ArgumentOutOfRangeException("In AddDataRow FieldNames() e FieldFormats() devono avere lo stesso numero di elementi!")

        Dim NewLI As New ListViewItem
        NewLI.Tag = DR
        If FieldNames.Length > 0 Then
            NewLI.Text = FormatField(DR(FieldNames(0)), FieldFormats(0), NullText).Trim
        End If
        If FieldNames.Length > 1 Then
            For ID As Integer = 1 To FieldNames.Length - 1
                NewLI.SubItems.Add(FormatField(DR(FieldNames(ID)), FieldFormats(ID), NullText).Trim)
            Next
        End If

        If InsertIndex = Integer.MaxValue Then
            ListView.Items.Add(NewLI)
        Else
            ListView.Items.Insert(InsertIndex, NewLI)
        End If

        Return NewLI
    End Function
    Public Shared Function InsertDataRowTagValue(ByVal ListView As ListView, ByVal InsertIndex As Integer, ByVal DR As DataRow, ByVal TagFieldName As String, ByVal NullText As String, ByVal ParamArray FieldNames() As String) As ListViewItem
        If DR Is Nothing Then Return Nothing

        Dim NewLI As New ListViewItem
        ' With no TagFieldName the Tag stays Nothing; a DBNull value is stored as Nothing rather
        ' than DBNull, so the Integer and String finders see it as 0 or empty.
        If TagFieldName IsNot Nothing AndAlso TagFieldName <> "" Then
            If Not DR.IsNull(TagFieldName) Then NewLI.Tag = DR(TagFieldName) Else NewLI.Tag = Nothing
        End If
        If FieldNames.Length > 0 Then
            NewLI.Text = FormatField(DR(FieldNames(0)), NullText).Trim
        End If
        If FieldNames.Length > 1 Then
            For ID As Integer = 1 To FieldNames.Length - 1
                NewLI.SubItems.Add(FormatField(DR(FieldNames(ID)), NullText).Trim)
            Next
        End If

        If InsertIndex = Integer.MaxValue Then
            ListView.Items.Add(NewLI)
        Else
            ListView.Items.Insert(InsertIndex, NewLI)
        End If

        Return NewLI
    End Function
    Public Shared Function InsertDataRowTagValue(ByVal ListView As ListView, ByVal InsertIndex As Integer, ByVal DR As DataRow, ByVal TagFieldName As String, ByVal NullText As String, ByVal FieldNames() As String, ByVal FieldFormats() As String) As ListViewItem
        If DR Is Nothing Then Return Nothing

        If FieldNames.Length <> FieldFormats.Length Then Throw New ArgumentOutOfRangeException("In AddDataRow FieldNames() e FieldFormats() devono avere lo stesso numero di elementi!")

        Dim NewLI As New ListViewItem
        If TagFieldName IsNot Nothing AndAlso TagFieldName <> "" Then
            If Not DR.IsNull(TagFieldName) Then NewLI.Tag = DR(TagFieldName) Else NewLI.Tag = Nothing
        End If
        If FieldNames.Length > 0 Then
            NewLI.Text = FormatField(DR(FieldNames(0)), FieldFormats(0), NullText).Trim
        End If
        If FieldNames.Length > 1 Then
            For ID As Integer = 1 To FieldNames.Length - 1
                NewLI.SubItems.Add(FormatField(DR(FieldNames(ID)), FieldFormats(ID), NullText).Trim)
            Next
        End If

        If InsertIndex = Integer.MaxValue Then
            ListView.Items.Add(NewLI)
        Else
            ListView.Items.Insert(InsertIndex, NewLI)
        End If

        Return NewLI
    End Function
#End Region

#Region "AutoSizeColumns"
    ''' <summary>
    ''' Automatically resizes the ListView columns.
    ''' </summary>
    ''' <param name="LV">The ListView to resize.</param>
    Public Shared Sub AutoSizeListViewColumns(ByVal LV As ListView)
        ' Sizes each column to the widest of its header text and the cell texts in that column,
        ' measured with a Graphics from CreateGraphics. Cells are matched to columns by position
        ' C, and items with fewer subitems are skipped for that column. Example: widest text 120
        ' px, border width 1 and a 16 px SmallImageList on column 0 gives 120 + 16 + 2 + 10 = 148.
        With LV.CreateGraphics
            Try
                ' BeginUpdate suppresses repaints while widths change; the Finally block ends the
                ' update and disposes the Graphics even if measuring throws.
                LV.BeginUpdate()
                Dim C As Integer = 0
                For Each Col As ColumnHeader In LV.Columns
                    Dim MaxSizeI As Integer
                    Dim MaxSizeF As SizeF = .MeasureString(Col.Text, LV.Font)
                    MaxSizeI = CInt(MaxSizeF.Width)

                    For Each IT As ListViewItem In LV.Items
                        If IT.SubItems.Count >= C + 1 Then
                            ' Uses the most specific font set: the subitem's, else the item's,
                            ' else the ListView's.
                            Dim F As Font = If(IT.SubItems(C).Font Is Nothing, If(IT.Font Is Nothing, IT.ListView.Font, IT.Font), IT.SubItems(C).Font)
                            Dim Size1F As SizeF = .MeasureString(IT.SubItems(C).Text, F)
                            Dim Size1I As Integer = CInt(Size1F.Width)
                            If Size1I > MaxSizeI Then
                                MaxSizeI = Size1I
                            End If
                        End If
                    Next

                    ' Only column 0 holds the small icon, so its width is added there alone.
                    If C = 0 AndAlso LV.SmallImageList IsNot Nothing Then
                        MaxSizeI += LV.SmallImageList.ImageSize.Width
                    End If
                    ' Adds both side borders plus 10 px of padding.
                    Col.Width = MaxSizeI + System.Windows.Forms.SystemInformation.BorderSize.Width * 2 + 10
                    C += 1
                Next
            Finally
                LV.EndUpdate()
                .Dispose()
            End Try
        End With
    End Sub
#End Region
End Class
