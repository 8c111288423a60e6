' Defines the data contracts that carry the parameters and results of service operations as WCF
' message bodies, one class per request or response. Each class holds only public fields, a
' parameterless constructor and a constructor that copies every argument into the matching field.
' The serializer writes fields in ascending Order. Reference-type fields marked EmitDefaultValue
' false are left out of the message when Nothing, while Integer, Boolean and Date fields are
' always written.
Option Strict On
Option Explicit On


Namespace AppWebService

    ''' <summary>
    ''' Body of a request that sends a device identifier and a product number. The EditorBrowsable
    ''' Advanced attribute can hide it from IntelliSense listings, and DebuggerStepThrough makes the
    ''' debugger step over its constructors.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://service.ralrovel.net/")>  _
    Public Class HasLicenseRequestBody
        
        ''' <summary>
        ''' When DeviceID is Nothing, the element is omitted rather than sent empty. For example,
        ''' New HasLicenseRequestBody(Nothing, 0) serializes only a ProductID element with value 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public DeviceID() As Byte
        
        ''' <summary>
        ''' ProductID has no EmitDefaultValue setting, so a value of 0 is still written.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public ProductID As Integer
        
        ''' <summary>
        ''' The serializer can populate instances without running a constructor, so any
        ''' initialization added here would not apply to deserialized objects.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The array is stored by reference, not copied, so later changes to the caller's array
        ''' also show up in this body until it is serialized.
        ''' </summary>
        Public Sub New(ByVal DeviceID() As Byte, ByVal ProductID As Integer)
            MyBase.New
            Me.DeviceID = DeviceID
            Me.ProductID = ProductID
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body whose RemoveFromClient and Message fields also appear in
    ''' CheckLicenseResponseBody, so the same information can be sent in both directions.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://service.ralrovel.net/")>  _
    Public Class CheckLicenseRequestBody
        
        ''' <summary>
        ''' Order values fix the position of each element in the body, so renumbering them changes
        ''' the wire format expected by the other side.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public DeviceID() As Byte
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public Code As String
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public ProductID As Integer
        
        ''' <summary>
        ''' RemoveFromClient is a value type and is always written, even when it is False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public RemoveFromClient As Boolean
        
        ''' <summary>
        ''' When Message is Nothing, the element is omitted. An empty string is still written,
        ''' because only the type's default value is suppressed.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public Message As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Parameters follow the same sequence as the Order values. All five are assigned without
        ''' checks, so Nothing is accepted for DeviceID, Code and Message.
        ''' </summary>
        Public Sub New(ByVal DeviceID() As Byte, ByVal Code As String, ByVal ProductID As Integer, ByVal RemoveFromClient As Boolean, ByVal Message As String)
            MyBase.New
            Me.DeviceID = DeviceID
            Me.Code = Code
            Me.ProductID = ProductID
            Me.RemoveFromClient = RemoveFromClient
            Me.Message = Message
        End Sub
    End Class
    
    ''' <summary>
    ''' Response body returned for the check-license request. Its first two fields are Booleans that
    ''' are always present, and only Message may be missing.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://service.ralrovel.net/")>  _
    Public Class CheckLicenseResponseBody
        
        ''' <summary>
        ''' CheckLicenseResult is always serialized, so a response that omits it deserializes as
        ''' False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public CheckLicenseResult As Boolean
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public RemoveFromClient As Boolean
        
        ''' <summary>
        ''' When the other side leaves Message out, this field stays Nothing after deserialization.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public Message As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Fills all three fields at once, in the same order as they appear on the wire.
        ''' </summary>
        Public Sub New(ByVal CheckLicenseResult As Boolean, ByVal RemoveFromClient As Boolean, ByVal Message As String)
            MyBase.New
            Me.CheckLicenseResult = CheckLicenseResult
            Me.RemoveFromClient = RemoveFromClient
            Me.Message = Message
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body that pairs a device identifier with an array of KeyValueInfo entries.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://service.ralrovel.net/")>  _
    Public Class StoreValuesRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public DeviceID() As Byte
        
        ''' <summary>
        ''' A Nothing array is omitted entirely. An empty array is still written as an empty
        ''' element, so receivers can tell the two cases apart.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public Values() As KeyValueInfo
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Both arrays are kept by reference, so their contents must not change before the message
        ''' is sent.
        ''' </summary>
        Public Sub New(ByVal DeviceID() As Byte, ByVal Values() As KeyValueInfo)
            MyBase.New
            Me.DeviceID = DeviceID
            Me.Values = Values
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body that sends an array of PCLicenseInfo entries together with a client time value.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://service.ralrovel.net/")>  _
    Public Class PCCheckLicensesRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public Licenses() As PCLicenseInfo
        
        ''' <summary>
        ''' Date is a value type, so it is always written. If the constructor is not given a value,
        ''' DateTime.MinValue is sent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public ClientUTCDateTime As Date
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The name suggests a UTC value, but the constructor stores the Date exactly as given and
        ''' does no conversion.
        ''' </summary>
        Public Sub New(ByVal Licenses() As PCLicenseInfo, ByVal ClientUTCDateTime As Date)
            MyBase.New
            Me.Licenses = Licenses
            Me.ClientUTCDateTime = ClientUTCDateTime
        End Sub
    End Class
    
    ''' <summary>
    ''' Has the same shape as StoreValuesRequestBody, but uses a PCID and an array of PCStoreValue
    ''' entries.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://service.ralrovel.net/")>  _
    Public Class PCStoreValuesRequestBody
        
        ''' <summary>
        ''' A Nothing PCID is omitted from the message.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public PCID() As Byte
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public Values() As PCStoreValue
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal PCID() As Byte, ByVal Values() As PCStoreValue)
            MyBase.New
            Me.PCID = PCID
            Me.Values = Values
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body whose License and Message fields are mirrored in PCActivateLicenseResponseBody.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://service.ralrovel.net/")>  _
    Public Class PCActivateLicenseRequestBody
        
        ''' <summary>
        ''' All three fields are reference types with EmitDefaultValue false, so a body built with
        ''' the parameterless constructor serializes with no child elements.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public Data As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public License() As Byte
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public Message As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Data As String, ByVal License() As Byte, ByVal Message As String)
            MyBase.New
            Me.Data = Data
            Me.License = License
            Me.Message = Message
        End Sub
    End Class
    
    ''' <summary>
    ''' Response body for the activation request. Its Boolean result is always present, while
    ''' License and Message can be missing.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://service.ralrovel.net/")>  _
    Public Class PCActivateLicenseResponseBody
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public PCActivateLicenseResult As Boolean
        
        ''' <summary>
        ''' After deserialization, License is Nothing whenever the element was absent from the
        ''' response.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public License() As Byte
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public Message As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the result, License and Message as given. The License array is kept by reference.
        ''' </summary>
        Public Sub New(ByVal PCActivateLicenseResult As Boolean, ByVal License() As Byte, ByVal Message As String)
            MyBase.New
            Me.PCActivateLicenseResult = PCActivateLicenseResult
            Me.License = License
            Me.Message = Message
        End Sub
    End Class
End Namespace
