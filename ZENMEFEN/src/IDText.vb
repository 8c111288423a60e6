' Pairs an identifier of any type with display text, so list controls show the text while code
' reads back the identifier. Shared helpers build item arrays from objects by property name (via
' reflection) or from DataTable rows. Other helpers read the selected ID from a ComboBox,
' ToolStripComboBox or ListBox, and find items or indexes by ID. When reading the ID for database
' use, no selection or a chosen "null" ID becomes DBNull.Value. The helpers cast control items to
' IDText(Of IDType), so those items must be of that type. TextIDText and IntIDText fix the ID type
' to String and Integer.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Data

Public Class TextIDText
    Inherits IDText(Of String)

    Public Sub New(ID As String, Text As String)
        MyBase.New(ID, Text)
    End Sub

End Class
Public Class IntIDText
    Inherits IDText(Of Integer)

    Public Sub New(ID As Integer, Text As String)
        MyBase.New(ID, Text)
    End Sub
End Class
Public Class IDText(Of IDType)
    Public Property ID As IDType
    Public Property Text As String
    ''' <summary>
    ''' ComboBox and ListBox display each item through ToString, so Text is what the user sees.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Text
    End Function
    ''' <summary>
    ''' Returns the selected item's ID boxed as Object, or DBNull.Value when SelectedIndex is -1, so
    ''' the result can go straight into a database parameter.
    ''' </summary>
    Public Shared Function DBGetSelectedID(ComboBox As Windows.Forms.ComboBox) As Object
        If ComboBox.SelectedIndex > -1 Then
            Return CType(ComboBox.SelectedItem, IDText(Of IDType)).ID
        Else
            Return DBNull.Value
        End If
    End Function
    ''' <summary>
    ''' A selected item whose ID is Nothing or equals NullIDValue also maps to DBNull.Value. For
    ''' example, with IntIDText items and NullIDValue 0, a placeholder item with ID 0 yields
    ''' DBNull.Value while ID 5 yields 5.
    ''' </summary>
    Public Shared Function DBGetSelectedID(ComboBox As Windows.Forms.ComboBox, NullIDValue As IDType) As Object
        If ComboBox.SelectedIndex > -1 Then
            Dim T As IDText(Of IDType) = CType(ComboBox.SelectedItem, IDText(Of IDType))
            ' The Nothing test comes first so Equals is never called on a null ID; for a
            ' non-nullable value type such as Integer it is always true.
            If T.ID IsNot Nothing AndAlso Not T.ID.Equals(NullIDValue) Then
                Return T.ID
            Else
                Return DBNull.Value
            End If
        Else
            Return DBNull.Value
        End If
    End Function
    ''' <summary>
    ''' The ToolStripComboBox overloads unwrap the hosted ComboBox through Control and delegate to
    ''' it, so both controls follow the same rules.
    ''' </summary>
    Public Shared Function DBGetSelectedID(ToolStripComboBox As Windows.Forms.ToolStripComboBox) As Object
        Return DBGetSelectedID(DirectCast(ToolStripComboBox.Control, Windows.Forms.ComboBox))
    End Function
    Public Shared Function DBGetSelectedID(ToolStripComboBox As Windows.Forms.ToolStripComboBox, NullIDValue As IDType) As Object
        Return DBGetSelectedID(DirectCast(ToolStripComboBox.Control, Windows.Forms.ComboBox), NullIDValue)
    End Function
    Public Shared Function DBGetSelectedID(ListBox As Windows.Forms.ListBox) As Object
        If ListBox.SelectedIndex > -1 Then
            Return CType(ListBox.SelectedItem, IDText(Of IDType)).ID
        Else
            Return DBNull.Value
        End If
    End Function
    Public Shared Function DBGetSelectedID(ListBox As Windows.Forms.ListBox, NullIDValue As IDType) As Object
        If ListBox.SelectedIndex > -1 Then
            Dim T As IDText(Of IDType) = CType(ListBox.SelectedItem, IDText(Of IDType))
            If T.ID IsNot Nothing AndAlso Not T.ID.Equals(NullIDValue) Then
                Return T.ID
            Else
                Return DBNull.Value
            End If
        Else
            Return DBNull.Value
        End If
    End Function
    ''' <summary>
    ''' Returns the position of the first item whose ID equals ID, or DefaultIndex when none
    ''' matches. Index grows by one for each skipped item, so it equals the item's position in
    ''' Items. For example, with IDs 3, 7 and 9, searching 7 gives 1 and searching 4 gives -1.
    ''' </summary>
    Public Shared Function FindIndexByID(ComboBox As Windows.Forms.ComboBox, ID As IDType, Optional DefaultIndex As Integer = -1) As Integer
        Dim Index As Integer = 0
        Dim TmpItem As IDText(Of IDType)
        For Each TmpItem In ComboBox.Items
            ' Two Nothing IDs count as a match, while Nothing on only one side is a mismatch;
            ' Equals is only called on a non-Nothing item ID.
            If TmpItem.ID IsNot Nothing OrElse ID IsNot Nothing Then
                If TmpItem.ID Is Nothing OrElse Not TmpItem.ID.Equals(ID) Then
                    Index += 1
                    Continue For
                End If
            End If
            Return Index
        Next
        Return DefaultIndex
    End Function

    Public Shared Function FindIndexByID(ToolStripComboBox As Windows.Forms.ToolStripComboBox, ID As IDType, Optional DefaultIndex As Integer = -1) As Integer
        Return FindIndexByID(DirectCast(ToolStripComboBox.Control, Windows.Forms.ComboBox), ID, DefaultIndex)
    End Function
    ''' <summary>
    ''' Same matching rule and result as the ComboBox overload, applied to ListBox items.
    ''' </summary>
    Public Shared Function FindIndexByID(ListBox As Windows.Forms.ListBox, ID As IDType, Optional DefaultIndex As Integer = -1) As Integer
        Dim Index As Integer = 0
        Dim TmpItem As IDText(Of IDType)
        For Each TmpItem In ListBox.Items
            If TmpItem.ID IsNot Nothing OrElse ID IsNot Nothing Then
                If TmpItem.ID Is Nothing OrElse Not TmpItem.ID.Equals(ID) Then
                    Index += 1
                    Continue For
                End If
            End If
            Return Index
        Next
        Return DefaultIndex
    End Function
    ''' <summary>
    ''' Uses the same matching rule as FindIndexByID but returns the item itself, or Nothing when no
    ''' item matches.
    ''' </summary>
    Public Shared Function FindItemByID(ComboBox As Windows.Forms.ComboBox, ID As IDType) As IDText(Of IDType)
        For Each TmpItem As IDText(Of IDType) In ComboBox.Items
            If TmpItem.ID IsNot Nothing OrElse ID IsNot Nothing Then
                If TmpItem.ID Is Nothing OrElse Not TmpItem.ID.Equals(ID) Then Continue For
            End If
            Return TmpItem
        Next
        Return Nothing
    End Function

    Public Shared Function FindItemByID(ToolStripComboBox As Windows.Forms.ToolStripComboBox, ID As IDType) As IDText(Of IDType)
        Return FindItemByID(DirectCast(ToolStripComboBox.Control, Windows.Forms.ComboBox), ID)
    End Function
    Public Shared Function FindItemByID(ListBox As Windows.Forms.ListBox, ID As IDType) As IDText(Of IDType)
        For Each TmpItem As IDText(Of IDType) In ListBox.Items
            If TmpItem.ID IsNot Nothing OrElse ID IsNot Nothing Then
                If TmpItem.ID Is Nothing OrElse Not TmpItem.ID.Equals(ID) Then Continue For
            End If
            Return TmpItem
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Unlike DBGetSelectedID, returns the typed ID and falls back to DefaultID when nothing is
    ''' selected; a selected item's ID is returned even when it is Nothing.
    ''' </summary>
    Public Shared Function GetSelectedID(ComboBox As Windows.Forms.ComboBox, DefaultID As IDType) As IDType
        If ComboBox.SelectedIndex > -1 Then
            Return CType(ComboBox.SelectedItem, IDText(Of IDType)).ID
        Else
            Return DefaultID
        End If
    End Function
    Public Shared Function GetSelectedID(ListBox As Windows.Forms.ListBox, DefaultID As IDType) As IDType
        If ListBox.SelectedIndex > -1 Then
            Return CType(ListBox.SelectedItem, IDText(Of IDType)).ID
        Else
            Return DefaultID
        End If
    End Function
    Public Shared Function GetSelectedID(ToolStripComboBox As Windows.Forms.ToolStripComboBox, DefaultID As IDType) As IDType
        Return GetSelectedID(DirectCast(ToolStripComboBox.Control, Windows.Forms.ComboBox), DefaultID)
    End Function
    Public Sub New(ID As IDType, Text As String)
        Me.ID = ID
        Me.Text = Text
    End Sub
    ''' <summary>
    ''' Passes Nothing as the default text, so no leading item is added.
    ''' </summary>
    Public Shared Function Load(List As System.Collections.IEnumerable, IDPropertyName As String, TextPropertyName As String) As IDText(Of IDType)()
        Return Load(List, IDPropertyName, TextPropertyName, Nothing, Nothing)
    End Function
    ''' <summary>
    ''' Reads two public instance properties, matched by name without regard to case, from each
    ''' element. If DefaultTextValue is not Nothing, a leading item such as (0, "(none)") comes
    ''' first, which pairs with NullIDValue 0 in DBGetSelectedID. A Nothing or empty list yields
    ''' only that item, or an empty array.
    ''' </summary>
    Public Shared Function Load(List As System.Collections.IEnumerable, IDPropertyName As String, TextPropertyName As String, DefaultIDValue As IDType, DefaultTextValue As String) As IDText(Of IDType)()
        Dim RV As New List(Of IDText(Of IDType))
        Dim T As Type = Nothing
        Dim IDInfo As Reflection.PropertyInfo = Nothing
        Dim TextInfo As Reflection.PropertyInfo = Nothing
        If DefaultTextValue IsNot Nothing Then
            RV.Add(New IDText(Of IDType)(DefaultIDValue, DefaultTextValue))
        End If
        If List IsNot Nothing Then
            For Each I As Object In List
                ' Properties are looked up once, on the first element's type, and reused for the
                ' rest, so all elements are expected to share that type. A missing property throws
                ' ArgumentException naming the property and the type.
                If T Is Nothing Then
                    T = I.GetType
                    IDInfo = T.GetProperty(IDPropertyName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.GetProperty Or Reflection.BindingFlags.IgnoreCase)
                    If IDInfo Is Nothing Then
                        Throw New ArgumentException("The ID property " & IDPropertyName & " is not found on object " & T.Name)
                    End If
                    TextInfo = T.GetProperty(TextPropertyName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.GetProperty Or Reflection.BindingFlags.IgnoreCase)
                    If TextInfo Is Nothing Then
                        Throw New ArgumentException("The Text property " & TextPropertyName & " is not found on object " & T.Name)
                    End If
                End If
                RV.Add(New IDText(Of IDType)(CType(IDInfo.GetValue(I, Nothing), IDType), CType(TextInfo.GetValue(I, Nothing), String)))
            Next
        End If
        Return RV.ToArray
    End Function
    Public Shared Function Load(DT As DataTable, IDFieldName As String, TextFieldName As String) As IDText(Of IDType)()
        Return Load(DT, IDFieldName, TextFieldName, Nothing, Nothing)
    End Function
    ''' <summary>
    ''' Uses the same default-item rule as the list overload; the field names are DataTable column
    ''' names, and the ID column value is converted to IDType.
    ''' </summary>
    Public Shared Function Load(DT As DataTable, IDFieldName As String, TextFieldName As String, DefaultIDValue As IDType, DefaultTextValue As String) As IDText(Of IDType)()
        Dim RV As New List(Of IDText(Of IDType))
        If DefaultTextValue IsNot Nothing Then
            RV.Add(New IDText(Of IDType)(DefaultIDValue, DefaultTextValue))
        End If
        If DT IsNot Nothing Then
            For Each R As DataRow In DT.Rows
                ' The IsNull check keeps DBNull out of Text, so a row with ID 12 and a null text
                ' column becomes ID 12 with Text "".
                RV.Add(New IDText(Of IDType)(CType(R(IDFieldName), IDType), If(R.IsNull(TextFieldName), "", R(TextFieldName))))
            Next
        End If
        Return RV.ToArray
    End Function
End Class
