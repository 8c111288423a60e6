' Wraps a SOAP service behind WCF's ClientBase, giving most operations an interface member that
' takes a request object and a plain-argument overload. Each interface member hands its request
' unchanged to the base class's Channel. Each convenience overload builds a new request and body,
' copies its arguments into the body, and calls the interface member through a cast of Me to
' AppWebServiceSoap. Synchronous overloads then unwrap the reply body, copy in/out fields back
' into ByRef arguments and return the result field. Asynchronous overloads return the whole
' response task. All calls share the one channel that ClientBase creates on first use.
Namespace AppWebService
    
    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over these members instead of into them. Every
    ''' call on an instance goes through the single channel owned by ClientBase. After a
    ''' communication failure that channel can be left Faulted, and then every later call on the
    ''' same instance fails too. Code that must keep talking to the service has to build a new
    ''' client at that point rather than retry on this one.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class AppWebServiceSoapClient
        Inherits System.ServiceModel.ClientBase(Of ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap)
        Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap
        
        ''' <summary>
        ''' Takes binding and address from the application configuration's endpoint entry for the
        ''' AppWebServiceSoap contract. Construction throws if the configuration has no such entry,
        ''' or has more than one and none is named.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Picks the configuration endpoint entry whose name matches endpointConfigurationName, so
        ''' one configuration file can hold several endpoints for this contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Binding settings come from the named configuration entry, but the address is replaced by
        ''' remoteAddress. The string is turned into an EndpointAddress, so it must be a well-formed
        ''' absolute URI or construction throws.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as the string form, but the caller supplies a ready EndpointAddress, which can
        ''' carry more than a bare URI, for example an identity or headers.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Reads nothing from configuration: binding and address both come from the caller. This is
        ''' the form to use when the application has no endpoint entry for this contract.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' EditorBrowsable Advanced hides this request-taking member from IntelliSense by default,
        ''' steering callers to the plain-argument overloads. It forwards the request as is, so
        ''' timeouts, transport errors and SOAP faults come back from this call as exceptions.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetSessionID(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.GetSessionIDRequest) As ZENMEFEN.PELLERIACom.AppWebService.GetSessionIDResponse Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.GetSessionID
            Return MyBase.Channel.GetSessionID(request)
        End Function
        
        ''' <summary>
        ''' The request body carries no fields, so the call sends an empty request and returns only
        ''' the GetSessionIDResult string taken from the reply body.
        ''' </summary>
        Public Function GetSessionID() As String
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.GetSessionIDRequest = New ZENMEFEN.PELLERIACom.AppWebService.GetSessionIDRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.GetSessionIDRequestBody
            ' The cast sends the call to whichever member implements the interface's GetSessionID,
            ' whatever that member is named. For GetCustomers and DeviceGetInfo this routing is
            ' needed, because their implementing members have different names.
            Dim retVal As ZENMEFEN.PELLERIACom.AppWebService.GetSessionIDResponse = CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).GetSessionID(inValue)
            Return retVal.Body.GetSessionIDResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetSessionIDAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.GetSessionIDRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.GetSessionIDResponse) Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.GetSessionIDAsync
            Return MyBase.Channel.GetSessionIDAsync(request)
        End Function
        
        ''' <summary>
        ''' Returns the task for the whole response instead of the bare string. After awaiting it,
        ''' callers read Body.GetSessionIDResult themselves.
        ''' </summary>
        Public Function GetSessionIDAsync() As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.GetSessionIDResponse)
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.GetSessionIDRequest = New ZENMEFEN.PELLERIACom.AppWebService.GetSessionIDRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.GetSessionIDRequestBody
            Return CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).GetSessionIDAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function Auth(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.AuthRequest) As ZENMEFEN.PELLERIACom.AppWebService.AuthResponse Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.Auth
            Return MyBase.Channel.Auth(request)
        End Function
        
        ''' <summary>
        ''' Puts ClientVer, Phase and Buf into the request body as given and returns the AuthResult
        ''' bytes from the reply unchanged. Phase is a Byte, so only 0 to 255 can be sent. No check
        ''' is made on Buf.
        ''' </summary>
        Public Function Auth(ByVal ClientVer As Byte, ByVal Phase As Byte, ByVal Buf() As Byte) As Byte()
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.AuthRequest = New ZENMEFEN.PELLERIACom.AppWebService.AuthRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.AuthRequestBody
            inValue.Body.ClientVer = ClientVer
            inValue.Body.Phase = Phase
            inValue.Body.Buf = Buf
            Dim retVal As ZENMEFEN.PELLERIACom.AppWebService.AuthResponse = CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).Auth(inValue)
            Return retVal.Body.AuthResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function AuthAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.AuthRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.AuthResponse) Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.AuthAsync
            Return MyBase.Channel.AuthAsync(request)
        End Function
        
        ''' <summary>
        ''' Same request as the synchronous Auth. The byte array result stays inside the response,
        ''' at Body.AuthResult.
        ''' </summary>
        Public Function AuthAsync(ByVal ClientVer As Byte, ByVal Phase As Byte, ByVal Buf() As Byte) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.AuthResponse)
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.AuthRequest = New ZENMEFEN.PELLERIACom.AppWebService.AuthRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.AuthRequestBody
            inValue.Body.ClientVer = ClientVer
            inValue.Body.Phase = Phase
            inValue.Body.Buf = Buf
            Return CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).AuthAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetLicense(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.GetLicenseRequest) As ZENMEFEN.PELLERIACom.AppWebService.GetLicenseResponse Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.GetLicense
            Return MyBase.Channel.GetLicense(request)
        End Function
        
        ''' <summary>
        ''' Message works in both directions: the caller's value is sent in the request, then
        ''' replaced by the reply body's Message. For example, if the caller passes "x" and the
        ''' reply holds "y", Message is "y" afterwards; if the reply holds Nothing, Message becomes
        ''' Nothing. ProductID is a Byte here, while HasLicense and CheckLicense take an Integer.
        ''' </summary>
        Public Function GetLicense(ByVal DeviceID() As Byte, ByVal ProductID As Byte, ByVal CustomerID As Integer, ByVal AuthCode As String, ByRef Message As String) As String
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.GetLicenseRequest = New ZENMEFEN.PELLERIACom.AppWebService.GetLicenseRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.GetLicenseRequestBody
            inValue.Body.DeviceID = DeviceID
            inValue.Body.ProductID = ProductID
            inValue.Body.CustomerID = CustomerID
            inValue.Body.AuthCode = AuthCode
            inValue.Body.Message = Message
            Dim retVal As ZENMEFEN.PELLERIACom.AppWebService.GetLicenseResponse = CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).GetLicense(inValue)
            ' Message is written back before the result is returned, so a caller that gets a
            ' license string also has the reply's message. If the reply body is Nothing, this line
            ' throws NullReferenceException and neither value reaches the caller.
            Message = retVal.Body.Message
            Return retVal.Body.GetLicenseResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetLicenseAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.GetLicenseRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.GetLicenseResponse) Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.GetLicenseAsync
            Return MyBase.Channel.GetLicenseAsync(request)
        End Function
        
        ''' <summary>
        ''' A method returning a Task cannot have ByRef parameters, so Message is sent by value
        ''' only. The updated message has to be read from Body.Message of the awaited response.
        ''' </summary>
        Public Function GetLicenseAsync(ByVal DeviceID() As Byte, ByVal ProductID As Byte, ByVal CustomerID As Integer, ByVal AuthCode As String, ByVal Message As String) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.GetLicenseResponse)
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.GetLicenseRequest = New ZENMEFEN.PELLERIACom.AppWebService.GetLicenseRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.GetLicenseRequestBody
            inValue.Body.DeviceID = DeviceID
            inValue.Body.ProductID = ProductID
            inValue.Body.CustomerID = CustomerID
            inValue.Body.AuthCode = AuthCode
            inValue.Body.Message = Message
            Return CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).GetLicenseAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function HasLicense(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.HasLicenseRequest) As ZENMEFEN.PELLERIACom.AppWebService.HasLicenseResponse Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.HasLicense
            Return MyBase.Channel.HasLicense(request)
        End Function
        
        ''' <summary>
        ''' Sends the device bytes and an Integer ProductID and returns the reply's HasLicenseResult
        ''' string. The string is not parsed or checked here.
        ''' </summary>
        Public Function HasLicense(ByVal DeviceID() As Byte, ByVal ProductID As Integer) As String
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.HasLicenseRequest = New ZENMEFEN.PELLERIACom.AppWebService.HasLicenseRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.HasLicenseRequestBody
            inValue.Body.DeviceID = DeviceID
            inValue.Body.ProductID = ProductID
            Dim retVal As ZENMEFEN.PELLERIACom.AppWebService.HasLicenseResponse = CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).HasLicense(inValue)
            Return retVal.Body.HasLicenseResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function HasLicenseAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.HasLicenseRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.HasLicenseResponse) Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.HasLicenseAsync
            Return MyBase.Channel.HasLicenseAsync(request)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of HasLicense. The result string is at Body.HasLicenseResult of the
        ''' awaited response.
        ''' </summary>
        Public Function HasLicenseAsync(ByVal DeviceID() As Byte, ByVal ProductID As Integer) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.HasLicenseResponse)
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.HasLicenseRequest = New ZENMEFEN.PELLERIACom.AppWebService.HasLicenseRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.HasLicenseRequestBody
            inValue.Body.DeviceID = DeviceID
            inValue.Body.ProductID = ProductID
            Return CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).HasLicenseAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function CheckLicense(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.CheckLicenseRequest) As ZENMEFEN.PELLERIACom.AppWebService.CheckLicenseResponse Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.CheckLicense
            Return MyBase.Channel.CheckLicense(request)
        End Function
        
        ''' <summary>
        ''' Carries two in/out values. RemoveFromClient and Message are both sent in the request and
        ''' both overwritten from the reply before the Boolean result is returned.
        ''' </summary>
        Public Function CheckLicense(ByVal DeviceID() As Byte, ByVal Code As String, ByVal ProductID As Integer, ByRef RemoveFromClient As Boolean, ByRef Message As String) As Boolean
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.CheckLicenseRequest = New ZENMEFEN.PELLERIACom.AppWebService.CheckLicenseRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.CheckLicenseRequestBody
            inValue.Body.DeviceID = DeviceID
            inValue.Body.Code = Code
            inValue.Body.ProductID = ProductID
            inValue.Body.RemoveFromClient = RemoveFromClient
            inValue.Body.Message = Message
            Dim retVal As ZENMEFEN.PELLERIACom.AppWebService.CheckLicenseResponse = CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).CheckLicense(inValue)
            ' The ByRef values are replaced whatever CheckLicenseResult turns out to be. A True
            ' result can still come with RemoveFromClient set by the reply, and a False result
            ' still updates Message.
            RemoveFromClient = retVal.Body.RemoveFromClient
            Message = retVal.Body.Message
            Return retVal.Body.CheckLicenseResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function CheckLicenseAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.CheckLicenseRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.CheckLicenseResponse) Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.CheckLicenseAsync
            Return MyBase.Channel.CheckLicenseAsync(request)
        End Function
        
        ''' <summary>
        ''' Both in/out values are passed by value here. Their updated forms are at
        ''' Body.RemoveFromClient and Body.Message of the awaited response.
        ''' </summary>
        Public Function CheckLicenseAsync(ByVal DeviceID() As Byte, ByVal Code As String, ByVal ProductID As Integer, ByVal RemoveFromClient As Boolean, ByVal Message As String) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.CheckLicenseResponse)
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.CheckLicenseRequest = New ZENMEFEN.PELLERIACom.AppWebService.CheckLicenseRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.CheckLicenseRequestBody
            inValue.Body.DeviceID = DeviceID
            inValue.Body.Code = Code
            inValue.Body.ProductID = ProductID
            inValue.Body.RemoveFromClient = RemoveFromClient
            inValue.Body.Message = Message
            Return CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).CheckLicenseAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function StoreValues(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.StoreValuesRequest) As ZENMEFEN.PELLERIACom.AppWebService.StoreValuesResponse Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.StoreValues
            Return MyBase.Channel.StoreValues(request)
        End Function
        
        ''' <summary>
        ''' Nothing from the reply is handed back. Returning normally only means a response arrived
        ''' without a fault; any failure reaches the caller as an exception from the interface call.
        ''' </summary>
        Public Sub StoreValues(ByVal DeviceID() As Byte, ByVal Values() As ZENMEFEN.PELLERIACom.AppWebService.KeyValueInfo)
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.StoreValuesRequest = New ZENMEFEN.PELLERIACom.AppWebService.StoreValuesRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.StoreValuesRequestBody
            inValue.Body.DeviceID = DeviceID
            inValue.Body.Values = Values
            Dim retVal As ZENMEFEN.PELLERIACom.AppWebService.StoreValuesResponse = CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).StoreValues(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function StoreValuesAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.StoreValuesRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.StoreValuesResponse) Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.StoreValuesAsync
            Return MyBase.Channel.StoreValuesAsync(request)
        End Function
        
        ''' <summary>
        ''' The returned task is the only way to learn whether the store completed. Code that does
        ''' not await it will not see a failure.
        ''' </summary>
        Public Function StoreValuesAsync(ByVal DeviceID() As Byte, ByVal Values() As ZENMEFEN.PELLERIACom.AppWebService.KeyValueInfo) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.StoreValuesResponse)
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.StoreValuesRequest = New ZENMEFEN.PELLERIACom.AppWebService.StoreValuesRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.StoreValuesRequestBody
            inValue.Body.DeviceID = DeviceID
            inValue.Body.Values = Values
            Return CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).StoreValuesAsync(inValue)
        End Function
        
        ''' <summary>
        ''' The member implementing the interface's GetCustomers has a different name, so
        ''' GetCustomers(request) is not callable on the class. The request form is reached only
        ''' through the AppWebServiceSoap interface.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function AppWebService_AppWebServiceSoap_GetCustomers(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.GetCustomersRequest) As ZENMEFEN.PELLERIACom.AppWebService.GetCustomersResponse Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.GetCustomers
            Return MyBase.Channel.GetCustomers(request)
        End Function
        
        ''' <summary>
        ''' Sends AuthCode and returns the CustomerInfo array from the reply body as received,
        ''' without checking or changing it.
        ''' </summary>
        Public Function GetCustomers(ByVal AuthCode As String) As ZENMEFEN.PELLERIACom.AppWebService.CustomerInfo()
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.GetCustomersRequest = New ZENMEFEN.PELLERIACom.AppWebService.GetCustomersRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.GetCustomersRequestBody
            inValue.Body.AuthCode = AuthCode
            ' Here the interface cast is required: a plain call to GetCustomers by name with a
            ' request argument would not find the renamed member.
            Dim retVal As ZENMEFEN.PELLERIACom.AppWebService.GetCustomersResponse = CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).GetCustomers(inValue)
            Return retVal.Body.GetCustomersResult
        End Function
        
        ''' <summary>
        ''' Renamed in the same way as the synchronous member, so callers holding a request object
        ''' must go through the interface.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function AppWebService_AppWebServiceSoap_GetCustomersAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.GetCustomersRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.GetCustomersResponse) Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.GetCustomersAsync
            Return MyBase.Channel.GetCustomersAsync(request)
        End Function
        
        ''' <summary>
        ''' Returns the response task. The CustomerInfo array is at Body.GetCustomersResult once the
        ''' task completes.
        ''' </summary>
        Public Function GetCustomersAsync(ByVal AuthCode As String) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.GetCustomersResponse)
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.GetCustomersRequest = New ZENMEFEN.PELLERIACom.AppWebService.GetCustomersRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.GetCustomersRequestBody
            inValue.Body.AuthCode = AuthCode
            Return CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).GetCustomersAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function PCCheckLicenses(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.PCCheckLicensesRequest) As ZENMEFEN.PELLERIACom.AppWebService.PCCheckLicensesResponse Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.PCCheckLicenses
            Return MyBase.Channel.PCCheckLicenses(request)
        End Function
        
        ''' <summary>
        ''' Sends the caller's PCLicenseInfo array together with a timestamp and returns whatever
        ''' PCLicenseInfo array the reply holds. Nothing here matches the returned entries to the
        ''' ones sent or keeps their order.
        ''' </summary>
        Public Function PCCheckLicenses(ByVal Licenses() As ZENMEFEN.PELLERIACom.AppWebService.PCLicenseInfo, ByVal ClientUTCDateTime As Date) As ZENMEFEN.PELLERIACom.AppWebService.PCLicenseInfo()
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.PCCheckLicensesRequest = New ZENMEFEN.PELLERIACom.AppWebService.PCCheckLicensesRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.PCCheckLicensesRequestBody
            inValue.Body.Licenses = Licenses
            ' The Date goes through unchanged. No conversion to UTC is done here, so the value's
            ' form is entirely up to the caller.
            inValue.Body.ClientUTCDateTime = ClientUTCDateTime
            Dim retVal As ZENMEFEN.PELLERIACom.AppWebService.PCCheckLicensesResponse = CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).PCCheckLicenses(inValue)
            Return retVal.Body.PCCheckLicensesResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function PCCheckLicensesAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.PCCheckLicensesRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.PCCheckLicensesResponse) Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.PCCheckLicensesAsync
            Return MyBase.Channel.PCCheckLicensesAsync(request)
        End Function
        
        ''' <summary>
        ''' Same request as PCCheckLicenses. The checked list is at Body.PCCheckLicensesResult of
        ''' the awaited response.
        ''' </summary>
        Public Function PCCheckLicensesAsync(ByVal Licenses() As ZENMEFEN.PELLERIACom.AppWebService.PCLicenseInfo, ByVal ClientUTCDateTime As Date) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.PCCheckLicensesResponse)
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.PCCheckLicensesRequest = New ZENMEFEN.PELLERIACom.AppWebService.PCCheckLicensesRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.PCCheckLicensesRequestBody
            inValue.Body.Licenses = Licenses
            inValue.Body.ClientUTCDateTime = ClientUTCDateTime
            Return CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).PCCheckLicensesAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function PCStoreValues(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.PCStoreValuesRequest) As ZENMEFEN.PELLERIACom.AppWebService.PCStoreValuesResponse Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.PCStoreValues
            Return MyBase.Channel.PCStoreValues(request)
        End Function
        
        ''' <summary>
        ''' Sends the PCID bytes and the PCStoreValue array. As with StoreValues, nothing from the
        ''' reply is returned; only an exception signals failure.
        ''' </summary>
        Public Sub PCStoreValues(ByVal PCID() As Byte, ByVal Values() As ZENMEFEN.PELLERIACom.AppWebService.PCStoreValue)
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.PCStoreValuesRequest = New ZENMEFEN.PELLERIACom.AppWebService.PCStoreValuesRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.PCStoreValuesRequestBody
            inValue.Body.PCID = PCID
            inValue.Body.Values = Values
            Dim retVal As ZENMEFEN.PELLERIACom.AppWebService.PCStoreValuesResponse = CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).PCStoreValues(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function PCStoreValuesAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.PCStoreValuesRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.PCStoreValuesResponse) Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.PCStoreValuesAsync
            Return MyBase.Channel.PCStoreValuesAsync(request)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of PCStoreValues. Awaiting the task is what surfaces a fault.
        ''' </summary>
        Public Function PCStoreValuesAsync(ByVal PCID() As Byte, ByVal Values() As ZENMEFEN.PELLERIACom.AppWebService.PCStoreValue) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.PCStoreValuesResponse)
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.PCStoreValuesRequest = New ZENMEFEN.PELLERIACom.AppWebService.PCStoreValuesRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.PCStoreValuesRequestBody
            inValue.Body.PCID = PCID
            inValue.Body.Values = Values
            Return CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).PCStoreValuesAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function PCInvalidateLicense(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.PCInvalidateLicenseRequest) As ZENMEFEN.PELLERIACom.AppWebService.PCInvalidateLicenseResponse Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.PCInvalidateLicense
            Return MyBase.Channel.PCInvalidateLicense(request)
        End Function
        
        ''' <summary>
        ''' Data goes one way, while Message is in/out: it is sent, then replaced by the reply's
        ''' Message before the Boolean result is returned.
        ''' </summary>
        Public Function PCInvalidateLicense(ByVal Data As String, ByRef Message As String) As Boolean
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.PCInvalidateLicenseRequest = New ZENMEFEN.PELLERIACom.AppWebService.PCInvalidateLicenseRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.PCInvalidateLicenseRequestBody
            inValue.Body.Data = Data
            inValue.Body.Message = Message
            Dim retVal As ZENMEFEN.PELLERIACom.AppWebService.PCInvalidateLicenseResponse = CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).PCInvalidateLicense(inValue)
            Message = retVal.Body.Message
            Return retVal.Body.PCInvalidateLicenseResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function PCInvalidateLicenseAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.PCInvalidateLicenseRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.PCInvalidateLicenseResponse) Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.PCInvalidateLicenseAsync
            Return MyBase.Channel.PCInvalidateLicenseAsync(request)
        End Function
        
        ''' <summary>
        ''' Message is by value here. The reply's text is at Body.Message and the outcome at
        ''' Body.PCInvalidateLicenseResult of the awaited response.
        ''' </summary>
        Public Function PCInvalidateLicenseAsync(ByVal Data As String, ByVal Message As String) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.PCInvalidateLicenseResponse)
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.PCInvalidateLicenseRequest = New ZENMEFEN.PELLERIACom.AppWebService.PCInvalidateLicenseRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.PCInvalidateLicenseRequestBody
            inValue.Body.Data = Data
            inValue.Body.Message = Message
            Return CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).PCInvalidateLicenseAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function PCActivateLicense(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.PCActivateLicenseRequest) As ZENMEFEN.PELLERIACom.AppWebService.PCActivateLicenseResponse Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.PCActivateLicense
            Return MyBase.Channel.PCActivateLicense(request)
        End Function
        
        ''' <summary>
        ''' Has two in/out values. The caller's License array and Message are sent, then both caller
        ''' variables are replaced by the reply's values before the Boolean result is returned.
        ''' </summary>
        Public Function PCActivateLicense(ByVal Data As String, ByRef License() As Byte, ByRef Message As String) As Boolean
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.PCActivateLicenseRequest = New ZENMEFEN.PELLERIACom.AppWebService.PCActivateLicenseRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.PCActivateLicenseRequestBody
            inValue.Body.Data = Data
            inValue.Body.License = License
            inValue.Body.Message = Message
            Dim retVal As ZENMEFEN.PELLERIACom.AppWebService.PCActivateLicenseResponse = CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).PCActivateLicense(inValue)
            ' This rebinds the caller's License variable to the reply's array rather than writing
            ' into the array the caller passed. Other references to the old array still see it as
            ' it was.
            License = retVal.Body.License
            Message = retVal.Body.Message
            Return retVal.Body.PCActivateLicenseResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function PCActivateLicenseAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.PCActivateLicenseRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.PCActivateLicenseResponse) Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.PCActivateLicenseAsync
            Return MyBase.Channel.PCActivateLicenseAsync(request)
        End Function
        
        ''' <summary>
        ''' Without ByRef, the activated license bytes have to be taken from Body.License of the
        ''' awaited response.
        ''' </summary>
        Public Function PCActivateLicenseAsync(ByVal Data As String, ByVal License() As Byte, ByVal Message As String) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.PCActivateLicenseResponse)
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.PCActivateLicenseRequest = New ZENMEFEN.PELLERIACom.AppWebService.PCActivateLicenseRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.PCActivateLicenseRequestBody
            inValue.Body.Data = Data
            inValue.Body.License = License
            inValue.Body.Message = Message
            Return CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).PCActivateLicenseAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function PCGetProductList(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.PCGetProductListRequest) As ZENMEFEN.PELLERIACom.AppWebService.PCGetProductListResponse Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.PCGetProductList
            Return MyBase.Channel.PCGetProductList(request)
        End Function
        
        ''' <summary>
        ''' Takes no arguments: the request body is empty. Returns the PCProductInfo array from the
        ''' reply as received.
        ''' </summary>
        Public Function PCGetProductList() As ZENMEFEN.PELLERIACom.AppWebService.PCProductInfo()
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.PCGetProductListRequest = New ZENMEFEN.PELLERIACom.AppWebService.PCGetProductListRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.PCGetProductListRequestBody
            Dim retVal As ZENMEFEN.PELLERIACom.AppWebService.PCGetProductListResponse = CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).PCGetProductList(inValue)
            Return retVal.Body.PCGetProductListResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function PCGetProductListAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.PCGetProductListRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.PCGetProductListResponse) Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.PCGetProductListAsync
            Return MyBase.Channel.PCGetProductListAsync(request)
        End Function
        
        ''' <summary>
        ''' Returns the response task. The product array is at Body.PCGetProductListResult.
        ''' </summary>
        Public Function PCGetProductListAsync() As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.PCGetProductListResponse)
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.PCGetProductListRequest = New ZENMEFEN.PELLERIACom.AppWebService.PCGetProductListRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.PCGetProductListRequestBody
            Return CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).PCGetProductListAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetUpdatableSoftwareList(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.GetUpdatableSoftwareListRequest) As ZENMEFEN.PELLERIACom.AppWebService.GetUpdatableSoftwareListResponse Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.GetUpdatableSoftwareList
            Return MyBase.Channel.GetUpdatableSoftwareList(request)
        End Function
        
        ''' <summary>
        ''' The result is the service's ArrayOfString type, not a String array, and is returned
        ''' exactly as the reply holds it.
        ''' </summary>
        Public Function GetUpdatableSoftwareList() As ZENMEFEN.PELLERIACom.AppWebService.ArrayOfString
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.GetUpdatableSoftwareListRequest = New ZENMEFEN.PELLERIACom.AppWebService.GetUpdatableSoftwareListRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.GetUpdatableSoftwareListRequestBody
            Dim retVal As ZENMEFEN.PELLERIACom.AppWebService.GetUpdatableSoftwareListResponse = CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).GetUpdatableSoftwareList(inValue)
            Return retVal.Body.GetUpdatableSoftwareListResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetUpdatableSoftwareListAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.GetUpdatableSoftwareListRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.GetUpdatableSoftwareListResponse) Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.GetUpdatableSoftwareListAsync
            Return MyBase.Channel.GetUpdatableSoftwareListAsync(request)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of GetUpdatableSoftwareList with an empty request body. The list is at
        ''' Body.GetUpdatableSoftwareListResult.
        ''' </summary>
        Public Function GetUpdatableSoftwareListAsync() As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.GetUpdatableSoftwareListResponse)
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.GetUpdatableSoftwareListRequest = New ZENMEFEN.PELLERIACom.AppWebService.GetUpdatableSoftwareListRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.GetUpdatableSoftwareListRequestBody
            Return CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).GetUpdatableSoftwareListAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Like GetCustomers, this implementing member is renamed, so the request form is reachable
        ''' only through the interface.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function AppWebService_AppWebServiceSoap_DeviceGetInfo(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.DeviceGetInfoRequest) As ZENMEFEN.PELLERIACom.AppWebService.DeviceGetInfoResponse Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.DeviceGetInfo
            Return MyBase.Channel.DeviceGetInfo(request)
        End Function
        
        ''' <summary>
        ''' Wraps SerialNumber in the request and returns the DeviceInfo object from the reply body
        ''' unchanged.
        ''' </summary>
        Public Function DeviceGetInfo(ByVal SerialNumber As String) As ZENMEFEN.PELLERIACom.AppWebService.DeviceInfo
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.DeviceGetInfoRequest = New ZENMEFEN.PELLERIACom.AppWebService.DeviceGetInfoRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.DeviceGetInfoRequestBody
            inValue.Body.SerialNumber = SerialNumber
            Dim retVal As ZENMEFEN.PELLERIACom.AppWebService.DeviceGetInfoResponse = CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).DeviceGetInfo(inValue)
            Return retVal.Body.DeviceGetInfoResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function AppWebService_AppWebServiceSoap_DeviceGetInfoAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.DeviceGetInfoRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.DeviceGetInfoResponse) Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.DeviceGetInfoAsync
            Return MyBase.Channel.DeviceGetInfoAsync(request)
        End Function
        
        ''' <summary>
        ''' Returns the response task. The DeviceInfo is at Body.DeviceGetInfoResult.
        ''' </summary>
        Public Function DeviceGetInfoAsync(ByVal SerialNumber As String) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.DeviceGetInfoResponse)
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.DeviceGetInfoRequest = New ZENMEFEN.PELLERIACom.AppWebService.DeviceGetInfoRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.DeviceGetInfoRequestBody
            inValue.Body.SerialNumber = SerialNumber
            Return CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).DeviceGetInfoAsync(inValue)
        End Function
        
        ''' <summary>
        ''' The interface declares this operation with no request or response wrapper. So there is a
        ''' single public member that calls the channel directly and returns its Boolean.
        ''' </summary>
        Public Function IsLocal() As Boolean Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.IsLocal
            Return MyBase.Channel.IsLocal
        End Function
        
        ''' <summary>
        ''' Unwrapped like IsLocal: the Task's Boolean comes straight from the channel.
        ''' </summary>
        Public Function IsLocalAsync() As System.Threading.Tasks.Task(Of Boolean) Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.IsLocalAsync
            Return MyBase.Channel.IsLocalAsync
        End Function
        
        ''' <summary>
        ''' An operation separate from GetSessionID, although both send an empty body and return a
        ''' string. Nothing here relates the two results.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function SessionID(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.SessionIDRequest) As ZENMEFEN.PELLERIACom.AppWebService.SessionIDResponse Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.SessionID
            Return MyBase.Channel.SessionID(request)
        End Function
        
        ''' <summary>
        ''' Builds an empty request and returns the reply body's SessionIDResult string.
        ''' </summary>
        Public Function SessionID() As String
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.SessionIDRequest = New ZENMEFEN.PELLERIACom.AppWebService.SessionIDRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.SessionIDRequestBody
            Dim retVal As ZENMEFEN.PELLERIACom.AppWebService.SessionIDResponse = CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).SessionID(inValue)
            Return retVal.Body.SessionIDResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function SessionIDAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.SessionIDRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.SessionIDResponse) Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.SessionIDAsync
            Return MyBase.Channel.SessionIDAsync(request)
        End Function
        
        ''' <summary>
        ''' The string is at Body.SessionIDResult of the awaited response.
        ''' </summary>
        Public Function SessionIDAsync() As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.SessionIDResponse)
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.SessionIDRequest = New ZENMEFEN.PELLERIACom.AppWebService.SessionIDRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.SessionIDRequestBody
            Return CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).SessionIDAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function SendMail(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.SendMailRequest) As ZENMEFEN.PELLERIACom.AppWebService.SendMailResponse Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.SendMail
            Return MyBase.Channel.SendMail(request)
        End Function
        
        ''' <summary>
        ''' To is bracketed because it is a Visual Basic keyword. All six values, including a
        ''' possibly empty Attachments array, are placed in the body as given. Nothing from the
        ''' reply is returned.
        ''' </summary>
        Public Sub SendMail(ByVal From As String, ByVal [To] As String, ByVal Subject As String, ByVal Body As String, ByVal IsHTML As Boolean, ByVal Attachments() As ZENMEFEN.PELLERIACom.AppWebService.MailAttachment)
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.SendMailRequest = New ZENMEFEN.PELLERIACom.AppWebService.SendMailRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.SendMailRequestBody
            inValue.Body.From = From
            ' After a member-access dot a keyword needs no brackets, so the body's To field is
            ' written plainly while the parameter still needs them.
            inValue.Body.To = [To]
            inValue.Body.Subject = Subject
            inValue.Body.Body = Body
            inValue.Body.IsHTML = IsHTML
            inValue.Body.Attachments = Attachments
            Dim retVal As ZENMEFEN.PELLERIACom.AppWebService.SendMailResponse = CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).SendMail(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function SendMailAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.SendMailRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.SendMailResponse) Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.SendMailAsync
            Return MyBase.Channel.SendMailAsync(request)
        End Function
        
        ''' <summary>
        ''' Same request as SendMail. Only awaiting the task reveals whether the service returned a
        ''' fault.
        ''' </summary>
        Public Function SendMailAsync(ByVal From As String, ByVal [To] As String, ByVal Subject As String, ByVal Body As String, ByVal IsHTML As Boolean, ByVal Attachments() As ZENMEFEN.PELLERIACom.AppWebService.MailAttachment) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.SendMailResponse)
            Dim inValue As ZENMEFEN.PELLERIACom.AppWebService.SendMailRequest = New ZENMEFEN.PELLERIACom.AppWebService.SendMailRequest
            inValue.Body = New ZENMEFEN.PELLERIACom.AppWebService.SendMailRequestBody
            inValue.Body.From = From
            inValue.Body.To = [To]
            inValue.Body.Subject = Subject
            inValue.Body.Body = Body
            inValue.Body.IsHTML = IsHTML
            inValue.Body.Attachments = Attachments
            Return CType(Me,ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap).SendMailAsync(inValue)
        End Function
        
        ''' <summary>
        ''' This is a call to a service operation. It does not close this client: the WCF channel
        ''' stays usable until Close or Abort is called on the client itself.
        ''' </summary>
        Public Sub CloseSession() Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.CloseSession
            MyBase.Channel.CloseSession
        End Sub
        
        ''' <summary>
        ''' Asynchronous CloseSession with a plain Task, since the operation returns no value. It
        ''' likewise leaves this client's channel open.
        ''' </summary>
        Public Function CloseSessionAsync() As System.Threading.Tasks.Task Implements ZENMEFEN.PELLERIACom.AppWebService.AppWebServiceSoap.CloseSessionAsync
            Return MyBase.Channel.CloseSessionAsync
        End Function
    End Class
End Namespace
