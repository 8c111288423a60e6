Imports System.Runtime.CompilerServices
Imports System.Reflection

<Extension()> _
Public Module Extenders

#Region "Net"

    ''' <summary>
    ''' CLSCompliant(False) because UInteger is not a CLS type.
    ''' </summary>
    <System.CLSCompliant(False), Extension()> _
    Function GetAPIInt(ByVal source As System.Net.IPAddress) As UInteger
        Return BitConverter.ToUInt32(source.GetAddressBytes, 0)
    End Function

    <System.CLSCompliant(False), Extension()> _
    Function FromInteger(ByVal source As UInteger) As System.Net.IPAddress
        Return Networking.IP.FromInteger(source)
    End Function

    <System.CLSCompliant(False), Extension()> _
    Function ToInteger(ByVal source As System.Net.IPAddress) As UInteger
        Dim i As Integer
        Dim IpBytes() As Byte = source.GetAddressBytes
        Dim IntegerByte(0 To 3) As Byte

        For i = 0 To 3
            IntegerByte(i) = IpBytes(3 - i)
        Next

        Return BitConverter.ToUInt32(IntegerByte, 0)

    End Function

#End Region

#Region "ScrollBar"
    'Imposta il valore di uno scrollbar controllando che sia contenuto tra min e max
    <Extension()> _
    Public Sub SafeSetValue(ByVal source As ScrollBar, ByVal Value As Integer)
        ' Assigning outside Minimum..Maximum throws ArgumentOutOfRangeException, hence the
        ' clamp. With range 0..100, 150 becomes 100 and -5 becomes 0.
        If Value < source.Minimum Then
            Value = source.Minimum
        ElseIf Value > source.Maximum Then
            Value = source.Maximum
        End If
        source.Value = Value
    End Sub

#End Region

#Region "SplitContainer"

    ''' <summary>
    ''' Sets the SplitContainer "source" Distance, fixed according to source.FixedPanel.
    ''' </summary>
    ''' <param name="source"></param>
    ''' <param name="Value">Distance related to FixedPanel</param>
    <Extension()> _
    Public Sub SetSplitterSafePosition(ByVal source As SplitContainer, ByVal Value As Integer)

        ' With Horizontal orientation the panels are stacked, so the splitter moves along the
        ' height.
        Dim TotalSize As Integer = If(source.Orientation = Orientation.Horizontal, source.Height, source.Width)

        Select Case source.FixedPanel
            Case FixedPanel.None
                ' With no fixed panel, Value is in thousandths of the total size: 250 on an
                ' 800-pixel container gives a distance of 200.
                source.SplitterDistance = Value / 1000.0 * CSng(TotalSize)
            Case FixedPanel.Panel1
                source.SplitterDistance = Value
            Case FixedPanel.Panel2
                ' With Panel2 fixed, Value is measured from the far edge, so it covers the
                ' right or bottom panel plus the splitter.
                source.SplitterDistance = TotalSize - Value
            Case Else
                source.SplitterDistance = Value
        End Select

    End Sub

    ''' <summary>
    ''' Gets the SplitContainer "source" Distance, fixed according to source.FixedPanel.
    ''' </summary>
    ''' <param name="source"></param>
    <Extension()> _
    Public Function GetSplitterSafePosition(ByVal source As SplitContainer) As Integer

        Dim Result As Integer
        Dim TotalSize As Integer = If(source.Orientation = Orientation.Horizontal, source.Height, source.Width)

        Select Case source.FixedPanel
            Case FixedPanel.None
                ' Inverse of SetSplitterSafePosition: a distance of 200 on 800 returns 250. A
                ' zero total size makes the division non-finite, and CInt throws
                ' OverflowException.
                Result = CInt(CSng(source.SplitterDistance) / CSng(TotalSize) * 1000.0F)
            Case FixedPanel.Panel1
                Result = source.SplitterDistance
            Case FixedPanel.Panel2
                ' Uses the same far-edge measure as the setter, so a stored value restores
                ' Panel2's size after the container is resized.
                Result = TotalSize - source.SplitterDistance
            Case Else
                Result = source.SplitterDistance
        End Select

        Return Result

    End Function

#End Region

    'Funzionamento dell'IDText -------------------------------------------------------------------------------------
#Region "IDText"

#Region "FindIndexByID"
    ''' <summary>Gets the index of the component with key ID in ComboBox</summary>
    ''' <param name="ComboBox">The ComboBox where to search</param>
    ''' <param name="ID">The component key</param>
    ''' <param name="DefaultIndex">An optional default value for the index to return (-1 is the default)</param>
    ''' <returns>The index of the component with key ID if present, or the DefaultIndex value</returns>
    ''' <remarks>This function can return -1 even if a component is selected (DefaultIndex can be different)</remarks>
    <Extension()> _
    Public Function FindIndexByID(Of IDType)(ByVal ComboBox As ComboBox, ByVal ID As IDType, Optional ByVal DefaultIndex As Integer = -1) As Integer
        ' These overloads only forward to IDText(Of IDType), so they can be called as
        ' extension methods on each control type.
        Return IDText(Of IDType).FindIndexByID(ComboBox, ID, DefaultIndex)
    End Function

    ''' <summary>Gets the index of the component with key ID in Toolstrip ComboBox</summary>
    ''' <param name="ToolStripComboBox">The ToolStripComboBox where to search</param>
    ''' <param name="ID">The component key</param>
    ''' <param name="DefaultIndex">An optional default value for the index to return (-1 is the default)</param>
    ''' <returns>The index of the component with key ID if present, or the DefaultIndex value</returns>
    ''' <remarks>This function can return -1 even if a component is selected (DefaultIndex can be different)</remarks>
    <Extension()> _
    Public Function FindIndexByID(Of IDType)(ByVal ToolStripComboBox As ToolStripComboBox, ByVal ID As IDType, Optional ByVal DefaultIndex As Integer = -1) As Integer
        Return IDText(Of IDType).FindIndexByID(ToolStripComboBox, ID, DefaultIndex)
    End Function

    ''' <summary>Gets the index of the component with key ID in ListBox</summary>
    ''' <param name="ListBox">The ListBox where to search</param>
    ''' <param name="ID">The component key</param>
    ''' <param name="DefaultIndex">An optional default value for the index to return (-1 is the default)</param>
    ''' <returns>The index of the component with key ID if present, or the DefaultIndex value</returns>
    ''' <remarks>This function can return -1 even if a component is selected (DefaultIndex can be different)</remarks>
    <Extension()> _
    Public Function FindIndexByID(Of IDType)(ByVal ListBox As ListBox, ByVal ID As IDType, Optional ByVal DefaultIndex As Integer = -1) As Integer
        Return IDText(Of IDType).FindIndexByID(ListBox, ID, DefaultIndex)
    End Function
#End Region

#Region "FindItemByID"

    ''' <summary>Gets the component (IDText) with key ID in ComboBox</summary>
    ''' <param name="ComboBox">The ComboBox where to search</param>
    ''' <param name="ID">The component key</param>
    ''' <returns>The component with key ID if present, or Nothing</returns>
    ''' <remarks>This function can return Nothing even if a component is selected</remarks>
    <Extension()> _
    Public Function FindItemByID(Of IDType)(ByVal ComboBox As ComboBox, ByVal ID As IDType) As IDText(Of IDType)
        Return IDText(Of IDType).FindItemByID(ComboBox, ID)
    End Function

    ''' <summary>Gets the component (IDText) with key ID in ToolStrip ComboBox</summary>
    ''' <param name="ToolStripComboBox">The ToolStripComboBox where to search</param>
    ''' <param name="ID">The component key</param>
    ''' <returns>The component with key ID if present, or Nothing</returns>
    ''' <remarks>This function can return Nothing even if a component is selected</remarks>
    <Extension()> _
    Public Function FindItemByID(Of IDType)(ByVal ToolStripComboBox As ToolStripComboBox, ByVal ID As IDType) As IDText(Of IDType)
        Return IDText(Of IDType).FindItemByID(ToolStripComboBox, ID)
    End Function

    ''' <summary>Gets the component (IDText) with key ID in ListBox</summary>
    ''' <param name="ListBox">The ListBox where to search</param>
    ''' <param name="ID">The component key</param>
    ''' <returns>The component with key ID if present, or Nothing</returns>
    ''' <remarks>This function can return Nothing even if a component is selected</remarks>
    <Extension()> _
    Public Function FindItemByID(Of IDType)(ByVal ListBox As ListBox, ByVal ID As IDType) As IDText(Of IDType)
        Return IDText(Of IDType).FindItemByID(ListBox, ID)
    End Function

#End Region

#Region "GetSelectedID"

    ''' <summary>Gets the selected item value in ComboBox</summary>
    ''' <param name="ComboBox">The ComboBox where to search</param>
    ''' <param name="DefaultID">The default value returned if the ComboBox selected value (if it exists) is not an IDText(Of IDType)</param>
    ''' <returns>The selected item key if it is an IDText(Of IDType), DefaultID otherwise</returns>
    ''' <remarks>This function can return Nothing even if a component is selected</remarks>
    <Extension()> _
    Public Function GetSelectedID(Of IDType)(ByVal ComboBox As ComboBox, ByVal DefaultID As IDType) As IDType
        Return IDText(Of IDType).GetSelectedID(ComboBox, DefaultID)
    End Function

    ''' <summary>Gets the selected item value in Toolstrip ComboBox</summary>
    ''' <param name="ToolStripComboBox">The ToolStripComboBox where to search</param>
    ''' <param name="DefaultID">The default value returned if the ToolStripComboBox selected value (if it exists) is not an IDText(Of IDType)</param>
    ''' <returns>The selected item key if it is an IDText(Of IDType), DefaultID otherwise</returns>
    ''' <remarks>This function can return Nothing even if a component is selected</remarks>
    <Extension()> _
    Public Function GetSelectedID(Of IDType)(ByVal ToolStripComboBox As ToolStripComboBox, ByVal DefaultID As IDType) As IDType
        Return IDText(Of IDType).GetSelectedID(ToolStripComboBox, DefaultID)
    End Function

    ''' <summary>Gets the selected item value in ListBox</summary>
    ''' <param name="ListBox">The ListBox where to search</param>
    ''' <param name="DefaultID">The default value returned if the ListBox selected value (if it exists) is not an IDText(Of IDType)</param>
    ''' <returns>The selected item key if it is an IDText(Of IDType), DefaultID otherwise</returns>
    ''' <remarks>This function can return Nothing even if a component is selected</remarks>
    <Extension()> _
    Public Function GetSelectedID(Of IDType)(ByVal ListBox As ListBox, ByVal DefaultID As IDType) As IDType
        Return IDText(Of IDType).GetSelectedID(ListBox, DefaultID)
    End Function

#End Region

#Region "DBGetSelectedID"

    ''' <summary>Gets the selected item value in ComboBox or its DBNull version</summary>
    ''' <param name="ComboBox">The ComboBox where to search</param>
    ''' <returns>The selected item key if it is is an IDText(Of IDType) and it is not ZeroValue, NullIDValue otherwise or DBNull for Entity Framework version (6.1.3)</returns>
    ''' <remarks>This function can return DBNull.Value and Nothing</remarks>
    <Extension()> _
    Public Function DBGetSelectedID(Of IDType)(ByVal ComboBox As ComboBox) As Object
        Return IDText(Of IDType).DBGetSelectedID(ComboBox)
    End Function

    ''' <summary>Gets the selected item value in ComboBox or its DBNull version</summary>
    ''' <param name="ComboBox">The ComboBox where to search</param>
    ''' <param name="NullIDValue">The value returned if SelectedIndex is -1 or the ComboBox selected value (if it exists) is not an IDText(Of IDType)</param>
    ''' <returns>The selected item key if it is is an IDText(Of IDType) and it is not ZeroValue, NullIDValue otherwise or DBNull for Entity Framework version (6.1.3)</returns>
    ''' <remarks>This function can return DBNull.Value and Nothing</remarks>
    <Extension()> _
    Public Function DBGetSelectedID(Of IDType)(ByVal ComboBox As ComboBox, ByVal NullIDValue As IDType) As Object
        Return IDText(Of IDType).DBGetSelectedID(ComboBox, NullIDValue)
    End Function

    ''' <summary>Gets the selected item value in ToolStripComboBox or its DBNull version</summary>
    ''' <param name="ToolStripComboBox">The ToolStripComboBox where to search</param>
    ''' <returns>The selected item key if it is is an IDText(Of IDType) and it is not ZeroValue, NullIDValue otherwise or DBNull for Entity Framework version (6.1.3)</returns>
    ''' <remarks>This function can return DBNull.Value and Nothing</remarks>
    <Extension()> _
    Public Function DBGetSelectedID(Of IDType)(ByVal ToolStripComboBox As ToolStripComboBox) As Object
        Return IDText(Of IDType).DBGetSelectedID(ToolStripComboBox)
    End Function

    ''' <summary>Gets the selected item value in ToolStripComboBox or its DBNull version</summary>
    ''' <param name="ToolStripComboBox">The ToolStripComboBox where to search</param>
    ''' <param name="NullIDValue">The value returned if SelectedIndex is -1 or the ToolStripComboBox selected value (if it exists) is not an IDText(Of IDType)</param>
    ''' <returns>The selected item key if it is is an IDText(Of IDType) and it is not ZeroValue, NullIDValue otherwise or DBNull for Entity Framework version (6.1.3)</returns>
    ''' <remarks>This function can return DBNull.Value and Nothing</remarks>
    <Extension()> _
    Public Function DBGetSelectedID(Of IDType)(ByVal ToolStripComboBox As ToolStripComboBox, ByVal NullIDValue As IDType) As Object
        Return IDText(Of IDType).DBGetSelectedID(ToolStripComboBox, NullIDValue)
    End Function

    ''' <summary>Gets the selected item value in ListBox or its DBNull version</summary>
    ''' <param name="ListBox">The ListBox where to search</param>
    ''' <returns>The selected item key if ZeroValue, DBNull for Entity Framework (version 6.1.3)</returns>
    ''' <remarks>This function can return DBNull.Value and Nothing</remarks>
    <Extension()> _
    Public Function DBGetSelectedID(Of IDType)(ByVal ListBox As ListBox) As Object
        Return IDText(Of IDType).DBGetSelectedID(ListBox)
    End Function

    ''' <summary>Gets the selected item value in ListBox or its DBNull version</summary>
    ''' <param name="ListBox">The ListBox where to search</param>
    ''' <param name="NullIDValue">The value returned if SelectedIndex is -1 or the ListBox selected value (if it exists) is not an IDText(Of IDType)</param>
    ''' <returns>The selected item key if it is is an IDText(Of IDType) and it is not ZeroValue, NullIDValue otherwise or DBNull for Entity Framework version (6.1.3)</returns>
    ''' <remarks>This function can return DBNull.Value and Nothing</remarks>
    <Extension()> _
    Public Function DBGetSelectedID(Of IDType)(ByVal ListBox As ListBox, ByVal NullIDValue As IDType) As Object
        Return IDText(Of IDType).DBGetSelectedID(ListBox, NullIDValue)
    End Function
#End Region

#Region "SelectByID"

    ''' <summary>Selects the component with key ID in ComboBox</summary>
    ''' <param name="ComboBox">The ComboBox where to search</param>
    ''' <param name="ID">The component key</param>
    ''' <param name="DefaultIndex">An optional default value for the index to return (-1 is the default)</param>
    ''' <returns>The index of the selected component. If ID is not present, it is set to DefaultIndex</returns>
    ''' <remarks>This function can return -1 even if a component is selected (DefaultIndex can be different)</remarks>
    <Extension()> _
    Public Function SelectByID(Of IDType)(ByVal ComboBox As ComboBox, ByVal ID As IDType, Optional ByVal DefaultIndex As Integer = -1) As Integer
        ' The found index, or DefaultIndex when ID is absent, is assigned directly. -1 clears
        ' the selection, an index outside the item list throws ArgumentOutOfRangeException,
        ' and a change raises SelectedIndexChanged.
        Dim i As Integer = FindIndexByID(Of IDType)(ComboBox, ID, DefaultIndex)
        ComboBox.SelectedIndex = i

        Return i
    End Function

    ''' <summary>Selects the component with key ID in ListBox</summary>
    ''' <param name="ListBox">The ListBox where to search</param>
    ''' <param name="ID">The component key</param>
    ''' <param name="DefaultIndex">An optional default value for the index to return (-1 is the default)</param>
    ''' <returns>The index of the selected component. If ID is not present, it is set to DefaultIndex</returns>
    ''' <remarks>This function can return -1 even if a component is selected (DefaultIndex can be different)</remarks>
    <Extension()> _
    Public Function SelectByID(Of IDType)(ByVal ListBox As ListBox, ByVal ID As IDType, Optional ByVal DefaultIndex As Integer = -1) As Integer
        Dim i As Integer = FindIndexByID(Of IDType)(ListBox, ID, DefaultIndex)
        ListBox.SelectedIndex = i

        Return i
    End Function

    ''' <summary>Selects the component with key ID in ToolStripComboBox</summary>
    ''' <param name="ToolStripComboBox">The ToolStripComboBox where to search</param>
    ''' <param name="ID">The component key</param>
    ''' <param name="DefaultIndex">An optional default value for the index to return (-1 is the default)</param>
    ''' <returns>The index of the selected component. If ID is not present, it is set to DefaultIndex</returns>
    ''' <remarks>This function can return -1 even if a component is selected (DefaultIndex can be different)</remarks>
    <Extension()> _
    Public Function SelectByID(Of IDType)(ByVal ToolStripComboBox As ToolStripComboBox, ByVal ID As IDType, Optional ByVal DefaultIndex As Integer = -1) As Integer
        ' Works on the hosted ComboBox, so the ComboBox overload does the selection.
        Return SelectByID(Of IDType)(CType(ToolStripComboBox.Control, ComboBox), ID, DefaultIndex)
    End Function

#End Region

#End Region

#Region "GetAttribute"
#Region "Members"
    <Extension()> _
    Public Function GetAttribute(Of AttributeType)(ByVal Member As MemberInfo, ByVal Inherit As Boolean) As AttributeType
        Dim Result As AttributeType()
        ' GetCustomAttributes returns Object(). Assigning it to AttributeType() needs the
        ' array's runtime element type to match, which holds when AttributeType is the
        ' attribute class being searched.
        Result = Member.GetCustomAttributes(GetType(AttributeType), Inherit)
        If Result.Length > 0 Then
            ' With several matches only the first is returned. When there are none, the result
            ' is Nothing, the default for the type.
            Return Result(0)
        Else
            Return Nothing
        End If
    End Function

    <Extension()> _
    Public Function TryGetAttribute(Of AttributeType)(ByVal Member As MemberInfo, ByVal Inherit As Boolean, ByRef ResultAttribute As AttributeType) As Boolean
        Dim Result As AttributeType()
        Result = Member.GetCustomAttributes(GetType(AttributeType), Inherit)
        If Result.Length > 0 Then
            ' ResultAttribute is left unchanged when the result is False.
            ResultAttribute = Result(0)
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Checks if Member contains AttributeType
    ''' </summary>
    ''' <typeparam name="AttributeType"></typeparam>
    ''' <param name="Member"></param>
    ''' <param name="Inherit"></param>
    <Extension()> _
    Public Function ContainsAttribute(Of AttributeType)(ByVal Member As MemberInfo, ByVal Inherit As Boolean) As Boolean
        Dim Result As AttributeType()
        Result = Member.GetCustomAttributes(GetType(AttributeType), Inherit)
        ' All matching attributes are still instantiated just to be counted.
        Return Result.Length > 0
    End Function

#End Region

#Region "Types"
    <Extension()> _
    Public Function GetAttribute(Of AttributeType)(ByVal [Object] As Type, ByVal Inherit As Boolean) As AttributeType
        Dim Result As AttributeType()
        Result = [Object].GetCustomAttributes(GetType(AttributeType), Inherit)
        If Result.Length > 0 Then
            Return Result(0)
        Else
            Return Nothing
        End If
    End Function

    <Extension()> _
    Public Function TryGetAttribute(Of AttributeType)(ByVal [Object] As Type, ByVal Inherit As Boolean, ByRef ResultAttribute As AttributeType) As Boolean
        Dim Result As AttributeType()
        Result = [Object].GetCustomAttributes(GetType(AttributeType), Inherit)
        If Result.Length > 0 Then
            ResultAttribute = Result(0)
            Return True
        Else
            Return False
        End If
    End Function

    <Extension()> _
    Public Function ContainsAttribute(Of AttributeType)(ByVal [Object] As Type, ByVal Inherit As Boolean) As Boolean
        Dim Result As AttributeType()
        Result = [Object].GetCustomAttributes(GetType(AttributeType), Inherit)
        Return Result.Length > 0
    End Function

#End Region

#Region "Assemblies"
    ''' <summary>
    ''' The assembly overloads have no Extension attribute, so they are called as ordinary
    ''' module functions with the assembly as the first argument.
    ''' </summary>
    Public Function GetAttribute(Of AttributeType)(ByVal Assembly As Assembly, ByVal Inherit As Boolean) As AttributeType
        Dim Result As AttributeType()
        Result = Assembly.GetCustomAttributes(GetType(AttributeType), Inherit)
        If Result.Length > 0 Then
            Return Result(0)
        Else
            Return Nothing
        End If
    End Function

    Public Function TryGetAttribute(Of AttributeType)(ByVal Assembly As Assembly, ByVal Inherit As Boolean, ByRef ResultAttribute As AttributeType) As Boolean
        Dim Result As AttributeType()
        Result = Assembly.GetCustomAttributes(GetType(AttributeType), Inherit)
        If Result.Length > 0 Then
            ResultAttribute = Result(0)
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ContainsAttribute(Of AttributeType)(ByVal Assembly As Assembly, ByVal Inherit As Boolean) As Boolean
        Dim Result As AttributeType()
        Result = Assembly.GetCustomAttributes(GetType(AttributeType), Inherit)
        Return Result.Length > 0
    End Function

#End Region
#End Region

End Module
