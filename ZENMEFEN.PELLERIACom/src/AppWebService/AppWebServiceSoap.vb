' Declares the SOAP service contract that a WCF client proxy uses to call the remote application
' web service, one method per remote operation. Each of the 18 operations appears twice: as a
' blocking method and as a Task-returning Async method that shares the same Action, so a caller
' can pick either style for the same wire call. Most operations take and return their own request
' and response wrapper types; only IsLocal and CloseSession have no request parameter. The
' interface holds no state and enforces no call order, so any required sequence of session calls
' is up to the server and the calling code.
Option Strict Off
Option Explicit On

Imports System

Namespace AppWebService
    
    ''' <summary>
    ''' The contract Namespace is the XML namespace of the SOAP messages, and it matches the prefix
    ''' of every Action below. ConfigurationName is the name that client endpoint configuration must
    ''' reference. Changing either string breaks matching with the service or with the
    ''' configuration.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://service.ralrovel.net/", ConfigurationName:="AppWebService.AppWebServiceSoap")>  _
    Public Interface AppWebServiceSoap
        
        ''' <summary>
        ''' The Action is shared with GetSessionIDAsync, and WCF pairs the two as one operation
        ''' because their names differ only by the Async suffix. Renaming or re-addressing one
        ''' without the other leaves two operations with one Action, which WCF rejects when it loads
        ''' the contract.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/GetSessionID", ReplyAction:="*")>  _
        Function GetSessionID(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.GetSessionIDRequest) As ZENMEFEN.PELLERIACom.AppWebService.GetSessionIDResponse
        
        ''' <summary>
        ''' Both forms send the identical request message, so the server cannot tell them apart;
        ''' choose between them only by whether the caller may block.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/GetSessionID", ReplyAction:="*")>  _
        Function GetSessionIDAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.GetSessionIDRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.GetSessionIDResponse)
        
        ''' <summary>
        ''' Auth has its own Action, separate from both GetSessionID and SessionID. Nothing in this
        ''' contract ties them together, so any need to obtain a session before authenticating lives
        ''' outside this interface.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/Auth", ReplyAction:="*")>  _
        Function Auth(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.AuthRequest) As ZENMEFEN.PELLERIACom.AppWebService.AuthResponse
        
        ''' <summary>
        ''' The returned Task completes with the AuthResponse, or faults with the exception the
        ''' blocking Auth call would have thrown.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/Auth", ReplyAction:="*")>  _
        Function AuthAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.AuthRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.AuthResponse)
        
        ''' <summary>
        ''' GetLicense, HasLicense and CheckLicense are three distinct wire operations with separate
        ''' Actions and message types, so one cannot stand in for another on the client side.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/GetLicense", ReplyAction:="*")>  _
        Function GetLicense(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.GetLicenseRequest) As ZENMEFEN.PELLERIACom.AppWebService.GetLicenseResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/GetLicense", ReplyAction:="*")>  _
        Function GetLicenseAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.GetLicenseRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.GetLicenseResponse)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/HasLicense", ReplyAction:="*")>  _
        Function HasLicense(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.HasLicenseRequest) As ZENMEFEN.PELLERIACom.AppWebService.HasLicenseResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/HasLicense", ReplyAction:="*")>  _
        Function HasLicenseAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.HasLicenseRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.HasLicenseResponse)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/CheckLicense", ReplyAction:="*")>  _
        Function CheckLicense(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.CheckLicenseRequest) As ZENMEFEN.PELLERIACom.AppWebService.CheckLicenseResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/CheckLicense", ReplyAction:="*")>  _
        Function CheckLicenseAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.CheckLicenseRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.CheckLicenseResponse)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/StoreValues", ReplyAction:="*")>  _
        Function StoreValues(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.StoreValuesRequest) As ZENMEFEN.PELLERIACom.AppWebService.StoreValuesResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/StoreValues", ReplyAction:="*")>  _
        Function StoreValuesAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.StoreValuesRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.StoreValuesResponse)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/GetCustomers", ReplyAction:="*")>  _
        Function GetCustomers(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.GetCustomersRequest) As ZENMEFEN.PELLERIACom.AppWebService.GetCustomersResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/GetCustomers", ReplyAction:="*")>  _
        Function GetCustomersAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.GetCustomersRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.GetCustomersResponse)
        
        ''' <summary>
        ''' The PC-prefixed operations are separate remote operations from the similarly named
        ''' unprefixed ones, such as PCStoreValues versus StoreValues. Each has its own Action and
        ''' wrapper types, so switching between them means changing both the method and the request
        ''' object.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/PCCheckLicenses", ReplyAction:="*")>  _
        Function PCCheckLicenses(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.PCCheckLicensesRequest) As ZENMEFEN.PELLERIACom.AppWebService.PCCheckLicensesResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/PCCheckLicenses", ReplyAction:="*")>  _
        Function PCCheckLicensesAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.PCCheckLicensesRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.PCCheckLicensesResponse)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/PCStoreValues", ReplyAction:="*")>  _
        Function PCStoreValues(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.PCStoreValuesRequest) As ZENMEFEN.PELLERIACom.AppWebService.PCStoreValuesResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/PCStoreValues", ReplyAction:="*")>  _
        Function PCStoreValuesAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.PCStoreValuesRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.PCStoreValuesResponse)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/PCInvalidateLicense", ReplyAction:="*")>  _
        Function PCInvalidateLicense(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.PCInvalidateLicenseRequest) As ZENMEFEN.PELLERIACom.AppWebService.PCInvalidateLicenseResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/PCInvalidateLicense", ReplyAction:="*")>  _
        Function PCInvalidateLicenseAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.PCInvalidateLicenseRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.PCInvalidateLicenseResponse)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/PCActivateLicense", ReplyAction:="*")>  _
        Function PCActivateLicense(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.PCActivateLicenseRequest) As ZENMEFEN.PELLERIACom.AppWebService.PCActivateLicenseResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/PCActivateLicense", ReplyAction:="*")>  _
        Function PCActivateLicenseAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.PCActivateLicenseRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.PCActivateLicenseResponse)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/PCGetProductList", ReplyAction:="*")>  _
        Function PCGetProductList(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.PCGetProductListRequest) As ZENMEFEN.PELLERIACom.AppWebService.PCGetProductListResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/PCGetProductList", ReplyAction:="*")>  _
        Function PCGetProductListAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.PCGetProductListRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.PCGetProductListResponse)
        
        ''' <summary>
        ''' As with the other wrapped operations, inputs are set on the request object and results
        ''' read from the response object rather than passed as plain parameters.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/GetUpdatableSoftwareList", ReplyAction:="*")>  _
        Function GetUpdatableSoftwareList(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.GetUpdatableSoftwareListRequest) As ZENMEFEN.PELLERIACom.AppWebService.GetUpdatableSoftwareListResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/GetUpdatableSoftwareList", ReplyAction:="*")>  _
        Function GetUpdatableSoftwareListAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.GetUpdatableSoftwareListRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.GetUpdatableSoftwareListResponse)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/DeviceGetInfo", ReplyAction:="*")>  _
        Function DeviceGetInfo(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.DeviceGetInfoRequest) As ZENMEFEN.PELLERIACom.AppWebService.DeviceGetInfoResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/DeviceGetInfo", ReplyAction:="*")>  _
        Function DeviceGetInfoAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.DeviceGetInfoRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.DeviceGetInfoResponse)
        
        ''' <summary>
        ''' IsLocal has no request wrapper and returns a bare Boolean, so the reply is unwrapped
        ''' into a single value. IsLocalAsync must keep a Boolean result to stay paired with it.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/IsLocal", ReplyAction:="*")>  _
        Function IsLocal() As Boolean
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/IsLocal", ReplyAction:="*")>  _
        Function IsLocalAsync() As System.Threading.Tasks.Task(Of Boolean)
        
        ''' <summary>
        ''' SessionID is a different operation from GetSessionID at the top of the interface, with
        ''' its own Action and message types; a call routed to one cannot expect the other's
        ''' response.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/SessionID", ReplyAction:="*")>  _
        Function SessionID(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.SessionIDRequest) As ZENMEFEN.PELLERIACom.AppWebService.SessionIDResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/SessionID", ReplyAction:="*")>  _
        Function SessionIDAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.SessionIDRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.SessionIDResponse)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/SendMail", ReplyAction:="*")>  _
        Function SendMail(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.SendMailRequest) As ZENMEFEN.PELLERIACom.AppWebService.SendMailResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/SendMail", ReplyAction:="*")>  _
        Function SendMailAsync(ByVal request As ZENMEFEN.PELLERIACom.AppWebService.SendMailRequest) As System.Threading.Tasks.Task(Of ZENMEFEN.PELLERIACom.AppWebService.SendMailResponse)
        
        ''' <summary>
        ''' CloseSession returns nothing but is not marked one-way. The client therefore still waits
        ''' for the server's reply and receives any fault the server returns.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/CloseSession", ReplyAction:="*")>  _
        Sub CloseSession()
        
        ''' <summary>
        ''' This returns a plain Task with no result; awaiting it is the only way to learn whether
        ''' the close failed.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/CloseSession", ReplyAction:="*")>  _
        Function CloseSessionAsync() As System.Threading.Tasks.Task
    End Interface
    
End Namespace
