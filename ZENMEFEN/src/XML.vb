''' <summary>
''' Reads values from XML nodes and attributes. The XML class has shared lookups for strings and
''' Booleans, each in a lenient form that returns a default and a strict form that throws, with
''' Boolean text handed to SHA.ConvertToBoolean. XMLExtensions adds generic readers that parse inner
''' or attribute text into an enum, case-insensitively, or another type via Convert.ChangeType,
''' returning the default on any conversion failure; its sub-node variants select a node by XPath
''' first and then call those readers.
''' </summary>
Public Class XML
    ''' <summary>
    ''' Private so the class cannot be instantiated; all its members are shared.
    ''' </summary>
    Private Sub New()

    End Sub
    ''' <summary>
    ''' DirectCast of a missed GetNamedItem lookup yields Nothing, which every caller checks for.
    ''' </summary>
    Public Shared Function GetAttributeByName(ByVal Attributes As System.Xml.XmlAttributeCollection, ByVal Name As String) As System.Xml.XmlAttribute
        Return DirectCast(Attributes.GetNamedItem(Name), System.Xml.XmlAttribute)
    End Function
    ''' <summary>
    ''' A null node, a node without an attribute collection such as a text node, or a missing
    ''' attribute all return DefaultValue.
    ''' </summary>
    Public Shared Function GetXMLAttributeValue(ByVal Node As System.Xml.XmlNode, ByVal AttributeName As String, ByVal DefaultValue As String) As String
        If (Node Is Nothing OrElse Node.Attributes Is Nothing) Then
            Return DefaultValue
        Else
            Dim Attr As System.Xml.XmlAttribute = XML.GetAttributeByName(Node.Attributes, AttributeName)
            Return If(Attr Is Nothing, DefaultValue, Attr.Value)
        End If
    End Function
    ''' <summary>
    ''' Strict form: a null node or name raises ArgumentNullException, and an absent attribute
    ''' raises ArgumentException naming both attribute and node.
    ''' </summary>
    Public Shared Function GetXMLAttributeValue(ByVal Node As System.Xml.XmlNode, ByVal AttributeName As String) As String
        If (Node Is Nothing OrElse Node.Attributes Is Nothing) Then
            Throw New ArgumentNullException("Il nodo è nullo")
        Else
            If (AttributeName Is Nothing) Then
                Throw New ArgumentNullException("Il nome dell'attributo è null")
            Else
                Dim Attr As System.Xml.XmlAttribute = XML.GetAttributeByName(Node.Attributes, AttributeName)
                If (Attr Is Nothing) Then
                    Throw New ArgumentException("Attributo " + AttributeName + " del nodo " + Node.Name + " non presente!")
                Else
                    Return Attr.Value
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Falls back like the string version, and also passes DefaultValue to SHA.ConvertToBoolean
    ''' alongside the attribute text.
    ''' </summary>
    Public Shared Function GetXMLAttributeBoolValue(ByVal Node As System.Xml.XmlNode, ByVal AttributeName As String, ByVal DefaultValue As Boolean) As Boolean
        If (Node Is Nothing OrElse Node.Attributes Is Nothing) Then
            Return DefaultValue
        Else
            Dim Attr As System.Xml.XmlAttribute = XML.GetAttributeByName(Node.Attributes, AttributeName)
            Return If(Attr Is Nothing, DefaultValue, SHA.ConvertToBoolean(Attr.Value, DefaultValue))
        End If
    End Function
    Public Shared Function GetXMLAttributeBoolValue(ByVal Node As System.Xml.XmlNode, ByVal AttributeName As String) As Boolean
        If (Node Is Nothing OrElse Node.Attributes Is Nothing) Then
            Throw New ArgumentNullException("Il nodo è nullo")
        Else
            If (AttributeName Is Nothing) Then
                Throw New ArgumentNullException("Il nome dell'attributo è null")
            Else
                Dim Attr As System.Xml.XmlAttribute = XML.GetAttributeByName(Node.Attributes, AttributeName)
                If (Attr Is Nothing) Then
                    Throw New ArgumentException("Attributo " + AttributeName + " del nodo " + Node.Name + " non presente!")
                Else
                    ' Once the attribute exists, its text goes to SHA.ConvertToBoolean with False
                    ' as the second argument.
                    Return SHA.ConvertToBoolean(Attr.Value, False)
                End If
            End If
        End If
    End Function
End Class

Public Module XMLExtensions
    ''' <summary>
    ''' Enums parse case-insensitively from trimmed inner text, other types through
    ''' Convert.ChangeType with the current culture; any exception, even from a null Node, returns
    ''' DefaultValue. Example: text "42" read as Integer gives 42, while "abc" gives the default.
    ''' </summary>
    Public Function GetValue(Of ValueType)(ByVal Node As System.Xml.XmlNode, ByVal DefaultValue As ValueType) As ValueType
        Try
            Dim Type As Type = GetType(ValueType)
            If Type.IsEnum Then
                Return CType(System.Enum.Parse(Type, Node.InnerText.Trim, True), ValueType)
            Else
                Return CType(System.Convert.ChangeType(Node.InnerText, GetType(ValueType)), ValueType)
            End If
        Catch ex As Exception
            Return DefaultValue
        End Try
    End Function
    ''' <summary>
    ''' Unlike GetValue, a null node or XPath throws; only the first matching sub-node is read, and
    ''' no match returns DefaultValue.
    ''' </summary>
    Public Function GetSubNodeValue(Of ValueType)(ByVal Node As System.Xml.XmlNode, ByVal XPath As String, ByVal NS As System.Xml.XmlNamespaceManager, ByVal DefaultValue As ValueType) As ValueType
        If Node Is Nothing Then Throw New ArgumentNullException("Il nodo è nullo")
        If XPath Is Nothing Then Throw New ArgumentNullException("L'espressione XPath è nulla")
        Dim SubNode As System.Xml.XmlNode = Node.SelectSingleNode(XPath, NS)
        If SubNode Is Nothing Then
            Return DefaultValue
        Else
            Return GetValue(Of ValueType)(SubNode, DefaultValue)
        End If
    End Function
    ''' <summary>
    ''' A null node or name throws, but a missing attribute or unparsable text returns DefaultValue.
    ''' Example with LogEventLevel and default Info: "debug" gives Debug, "verbose" gives Info.
    ''' </summary>
    Public Function GetAttributeValue(Of ValueType)(ByVal Node As System.Xml.XmlNode, ByVal AttributeName As String, ByVal DefaultValue As ValueType) As ValueType
        Dim Type As Type = GetType(ValueType)
        If (Node Is Nothing OrElse Node.Attributes Is Nothing) Then
            Throw New ArgumentNullException("Il nodo è nullo")
        Else
            If (AttributeName Is Nothing) Then
                Throw New ArgumentNullException("Il nome dell'attributo è null")
            Else
                Dim Attr As System.Xml.XmlAttribute = XML.GetAttributeByName(Node.Attributes, AttributeName)
                If (Attr Is Nothing) Then
                    Return DefaultValue
                Else
                    Dim AttributeValue As String = Attr.Value
                    Try
                        If Type.IsEnum Then
                            Return CType(System.Enum.Parse(Type, AttributeValue, True), ValueType)
                        Else
                            ' ChangeType has no String-to-Nullable conversion, so Nullable(Of T)
                            ' targets always end with DefaultValue.
                            Return CType(System.Convert.ChangeType(AttributeValue, GetType(ValueType)), ValueType)
                        End If
                    Catch ex As Exception
                        Return DefaultValue
                    End Try
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' AttributeName is checked only once a sub-node is found, and a selected text node, lacking
    ''' attributes, throws ArgumentNullException.
    ''' </summary>
    Public Function GetSubNodeAttributeValue(Of ValueType)(ByVal Node As System.Xml.XmlNode, ByVal XPath As String, ByVal AttributeName As String, ByVal NS As System.Xml.XmlNamespaceManager, ByVal DefaultValue As ValueType) As ValueType
        If Node Is Nothing Then Throw New ArgumentNullException("Il nodo è nullo")
        If XPath Is Nothing Then Throw New ArgumentNullException("L'espressione XPath è nulla")
        Dim SubNode As System.Xml.XmlNode = Node.SelectSingleNode(XPath, NS)
        If SubNode Is Nothing Then
            Return DefaultValue
        Else
            Return GetAttributeValue(Of ValueType)(SubNode, AttributeName, DefaultValue)
        End If
    End Function
End Module
