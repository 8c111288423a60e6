' Defines the data contracts a WCF client uses to exchange customer, license, product, device and
' mail-attachment records, plus two request message bodies, with a remote service. Each record
' class keeps its values in private backing fields and exposes them through properties whose
' setters raise PropertyChanged only when the new value counts as different. Each record also
' carries an ExtensionData slot, so elements this client does not know survive a read-modify-write
' round trip. The DataMember attributes fix the XML element order and which elements must appear,
' so they have to stay in step with the service's schema. No type calls another; they share only
' the common XML namespace.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace AppWebService
    
    ''' <summary>
    ''' Carries one customer record. The Name and Namespace given to DataContract decide how the XML
    ''' is matched against the service's schema, so changing either breaks that matching. Renaming
    ''' the class alone does not.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="CustomerInfo", [Namespace]:="http://service.ralrovel.net/"),  _
     System.SerializableAttribute()>  _
    Public Class CustomerInfo
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps the extension data out of [Serializable] runtime serialization, so
        ''' unknown elements are carried along only on the DataContractSerializer path.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Unlike the string fields, this one has no OptionalField. A runtime-serialized stream
        ''' that lacks it fails to deserialize, while a missing optional string field just stays
        ''' Nothing.
        ''' </summary>
        Private IDField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RagioneSocialeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CittaField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private InternetKeyField As String
        
        ''' <summary>
        ''' Holds any elements the deserializer read but could not map to a member, and writes them
        ''' back when the object is serialized again. Browsable(False) keeps it out of property
        ''' grids.
        ''' </summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsRequired makes deserialization throw when the ID element is absent. EmitDefaultValue
        ''' keeps its default, so an ID of 0 is still written.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property ID() As Integer
            Get
                Return Me.IDField
            End Get
            Set
                ' Integer.Equals compares values, so storing 5 over an existing 5 raises no event.
                If (Me.IDField.Equals(value) <> true) Then
                    Me.IDField = value
                    Me.RaisePropertyChanged("ID")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Members without an Order come first and are sorted by name, so the wire order here is
        ''' ID, RagioneSociale, then Citta (Order 2) and InternetKey (Order 3). With
        ''' EmitDefaultValue False, a Nothing value is left out of the XML entirely.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property RagioneSociale() As String
            Get
                Return Me.RagioneSocialeField
            End Get
            Set
                ' ReferenceEquals compares instances, not text. A different string object with the
                ' same characters counts as a change and raises the event; reassigning the very
                ' same instance is silent.
                If (Object.ReferenceEquals(Me.RagioneSocialeField, value) <> true) Then
                    Me.RagioneSocialeField = value
                    Me.RaisePropertyChanged("RagioneSociale")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public Property Citta() As String
            Get
                Return Me.CittaField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CittaField, value) <> true) Then
                    Me.CittaField = value
                    Me.RaisePropertyChanged("Citta")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public Property InternetKey() As String
            Get
                Return Me.InternetKeyField
            End Get
            Set
                If (Object.ReferenceEquals(Me.InternetKeyField, value) <> true) Then
                    Me.InternetKeyField = value
                    Me.RaisePropertyChanged("InternetKey")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Raised by every setter that detects a change, so bound UI or other listeners can
        ''' refresh.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' In VB, RaiseEvent does nothing when no handler is attached, so no null check is needed.
        ''' It is Protected so derived classes can raise the event for their own members.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries the result of a license check. Wire order is CDKey and PCID (unordered, sorted by
    ''' name), then IsValid (Order 2) and ErrorMsg (Order 3).
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="PCLicenseInfo", [Namespace]:="http://service.ralrovel.net/"),  _
     System.SerializableAttribute()>  _
    Public Class PCLicenseInfo
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CDKeyField As String
        
        ''' <summary>
        ''' The property stores the array reference it is given, not a copy, so later writes to that
        ''' array by the caller show through here.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PCIDField() As Byte
        
        ''' <summary>
        ''' Not marked OptionalField, so a runtime-serialized stream must contain it.
        ''' </summary>
        Private IsValidField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ErrorMsgField As String
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property CDKey() As String
            Get
                Return Me.CDKeyField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CDKeyField, value) <> true) Then
                    Me.CDKeyField = value
                    Me.RaisePropertyChanged("CDKey")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property PCID() As Byte()
            Get
                Return Me.PCIDField
            End Get
            Set
                ' The comparison is by array reference. Changing bytes inside the stored array
                ' raises nothing; only assigning a different array object does.
                If (Object.ReferenceEquals(Me.PCIDField, value) <> true) Then
                    Me.PCIDField = value
                    Me.RaisePropertyChanged("PCID")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Required, and still emitted when False because EmitDefaultValue keeps its default. A
        ''' response without this element fails to deserialize.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=2)>  _
        Public Property IsValid() As Boolean
            Get
                Return Me.IsValidField
            End Get
            Set
                If (Me.IsValidField.Equals(value) <> true) Then
                    Me.IsValidField = value
                    Me.RaisePropertyChanged("IsValid")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public Property ErrorMsg() As String
            Get
                Return Me.ErrorMsgField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ErrorMsgField, value) <> true) Then
                    Me.ErrorMsgField = value
                    Me.RaisePropertyChanged("ErrorMsg")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Pairs a product ID with its display name. Wire order is ID, then Name, both unordered and
    ''' sorted by name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="PCProductInfo", [Namespace]:="http://service.ralrovel.net/"),  _
     System.SerializableAttribute()>  _
    Public Class PCProductInfo
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' A Byte holds only 0 to 255, so a product ID outside that range cannot be represented in
        ''' this contract.
        ''' </summary>
        Private IDField As Byte
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NameField As String
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property ID() As Byte
            Get
                Return Me.IDField
            End Get
            Set
                If (Me.IDField.Equals(value) <> true) Then
                    Me.IDField = value
                    Me.RaisePropertyChanged("ID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property Name() As String
            Get
                Return Me.NameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.NameField, value) <> true) Then
                    Me.NameField = value
                    Me.RaisePropertyChanged("Name")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' CollectionDataContract makes each list entry serialize as an element named string in the
    ''' service namespace. Because it inherits List(Of String), all list operations are available to
    ''' callers.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.CollectionDataContractAttribute(Name:="ArrayOfString", [Namespace]:="http://service.ralrovel.net/", ItemName:="string"),  _
     System.SerializableAttribute()>  _
    Public Class ArrayOfString
        Inherits System.Collections.Generic.List(Of String)
    End Class
    
    ''' <summary>
    ''' Describes one device. Wire order is Model and SerialNumber (unordered, sorted by name), then
    ''' FirmwareVer, MacAddress, Platform, ProductionDate, DateRegistered, DateLastConnected and
    ''' DateShipped at Orders 2 through 8.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="DeviceInfo", [Namespace]:="http://service.ralrovel.net/"),  _
     System.SerializableAttribute()>  _
    Public Class DeviceInfo
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ModelField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SerialNumberField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FirmwareVerField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private MacAddressField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PlatformField As String
        
        ''' <summary>
        ''' The four date fields are Nullable and not OptionalField, so a runtime-serialized stream
        ''' must contain them, though each may hold no value.
        ''' </summary>
        Private ProductionDateField As System.Nullable(Of Date)
        
        Private DateRegisteredField As System.Nullable(Of Date)
        
        Private DateLastConnectedField As System.Nullable(Of Date)
        
        Private DateShippedField As System.Nullable(Of Date)
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property Model() As String
            Get
                Return Me.ModelField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ModelField, value) <> true) Then
                    Me.ModelField = value
                    Me.RaisePropertyChanged("Model")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property SerialNumber() As String
            Get
                Return Me.SerialNumberField
            End Get
            Set
                If (Object.ReferenceEquals(Me.SerialNumberField, value) <> true) Then
                    Me.SerialNumberField = value
                    Me.RaisePropertyChanged("SerialNumber")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public Property FirmwareVer() As String
            Get
                Return Me.FirmwareVerField
            End Get
            Set
                If (Object.ReferenceEquals(Me.FirmwareVerField, value) <> true) Then
                    Me.FirmwareVerField = value
                    Me.RaisePropertyChanged("FirmwareVer")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public Property MacAddress() As String
            Get
                Return Me.MacAddressField
            End Get
            Set
                If (Object.ReferenceEquals(Me.MacAddressField, value) <> true) Then
                    Me.MacAddressField = value
                    Me.RaisePropertyChanged("MacAddress")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public Property Platform() As String
            Get
                Return Me.PlatformField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PlatformField, value) <> true) Then
                    Me.PlatformField = value
                    Me.RaisePropertyChanged("Platform")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' IsRequired with a Nullable type means the element must always be present in the XML, but
        ''' it may be nil. A Nothing value is therefore written as a nil element rather than
        ''' omitted.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=5)>  _
        Public Property ProductionDate() As System.Nullable(Of Date)
            Get
                Return Me.ProductionDateField
            End Get
            Set
                ' Nullable.Equals treats two empty values as equal and compares dates by value.
                ' Nothing over Nothing raises no event, while Nothing over a date, or two
                ' different dates, does.
                If (Me.ProductionDateField.Equals(value) <> true) Then
                    Me.ProductionDateField = value
                    Me.RaisePropertyChanged("ProductionDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=6)>  _
        Public Property DateRegistered() As System.Nullable(Of Date)
            Get
                Return Me.DateRegisteredField
            End Get
            Set
                If (Me.DateRegisteredField.Equals(value) <> true) Then
                    Me.DateRegisteredField = value
                    Me.RaisePropertyChanged("DateRegistered")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=7)>  _
        Public Property DateLastConnected() As System.Nullable(Of Date)
            Get
                Return Me.DateLastConnectedField
            End Get
            Set
                If (Me.DateLastConnectedField.Equals(value) <> true) Then
                    Me.DateLastConnectedField = value
                    Me.RaisePropertyChanged("DateLastConnected")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=8)>  _
        Public Property DateShipped() As System.Nullable(Of Date)
            Get
                Return Me.DateShippedField
            End Get
            Set
                If (Me.DateShippedField.Equals(value) <> true) Then
                    Me.DateShippedField = value
                    Me.RaisePropertyChanged("DateShipped")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds one file to attach to a mail: Filename has no Order and is written first, then Content
    ''' at Order 1.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="MailAttachment", [Namespace]:="http://service.ralrovel.net/"),  _
     System.SerializableAttribute()>  _
    Public Class MailAttachment
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FilenameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ContentField() As Byte
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property Filename() As String
            Get
                Return Me.FilenameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.FilenameField, value) <> true) Then
                    Me.FilenameField = value
                    Me.RaisePropertyChanged("Filename")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Order values only set relative position and need not be contiguous, so Order 1 after an
        ''' unordered member is enough to place Content second.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public Property Content() As Byte()
            Get
                Return Me.ContentField
            End Get
            Set
                ' As with PCID, only replacing the array raises the event; editing its bytes in
                ' place does not.
                If (Object.ReferenceEquals(Me.ContentField, value) <> true) Then
                    Me.ContentField = value
                    Me.RaisePropertyChanged("Content")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body for an authentication call, using plain public fields with no change
    ''' notification and no extension data. EditorBrowsable Advanced hides the class from default
    ''' IntelliSense lists. Explicit Orders 0 to 2 fix the element sequence as ClientVer, Phase,
    ''' Buf.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class AuthRequestBody
        
        ''' <summary>
        ''' ClientVer and Phase keep the default EmitDefaultValue, so both are always sent, even
        ''' when 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public ClientVer As Byte
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public Phase As Byte
        
        ''' <summary>
        ''' Left out of the XML when Nothing. An empty, non-null array is still sent, as an empty
        ''' element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public Buf() As Byte
        
        ''' <summary>
        ''' Leaves ClientVer and Phase at 0 and Buf at Nothing, so the fields can be filled one by
        ''' one afterwards.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The parameters share the field names, so Me. is what directs each assignment to the
        ''' field. Buf keeps the caller's array reference, so changes the caller makes before
        ''' sending are included.
        ''' </summary>
        Public Sub New(ByVal ClientVer As Byte, ByVal Phase As Byte, ByVal Buf() As Byte)
            MyBase.New
            Me.ClientVer = ClientVer
            Me.Phase = Phase
            Me.Buf = Buf
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body for a license call, sent as DeviceID, ProductID, CustomerID, AuthCode, Message
    ''' in Order 0 to 4.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class GetLicenseRequestBody
        
        ''' <summary>
        ''' Omitted when Nothing; the stored array is the caller's own instance, not a copy.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public DeviceID() As Byte
        
        ''' <summary>
        ''' ProductID is a Byte and CustomerID an Integer, the same types as PCProductInfo.ID and
        ''' CustomerInfo.ID. Both are always sent, including 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public ProductID As Byte
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public CustomerID As Integer
        
        ''' <summary>
        ''' AuthCode and Message are left out when Nothing, but an empty string is still sent as an
        ''' empty element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public AuthCode As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public Message As String
        
        ''' <summary>
        ''' Leaves the arrays and strings at Nothing and the numeric IDs at 0, so those optional
        ''' elements are not sent until they are set.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' As in AuthRequestBody, Me. selects the fields over the same-named parameters. DeviceID
        ''' is stored by reference, so the caller's array is shared with this body.
        ''' </summary>
        Public Sub New(ByVal DeviceID() As Byte, ByVal ProductID As Byte, ByVal CustomerID As Integer, ByVal AuthCode As String, ByVal Message As String)
            MyBase.New
            Me.DeviceID = DeviceID
            Me.ProductID = ProductID
            Me.CustomerID = CustomerID
            Me.AuthCode = AuthCode
            Me.Message = Message
        End Sub
    End Class
End Namespace
