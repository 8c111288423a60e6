Option Strict Off
Option Explicit On

Imports System

Namespace AppWebService

    ' Message contracts of the AppWebServiceSoap operations: each request and response carries its
    ' Body (the data contract below or in Reference.vb / Reference.MessageBodies.vb) as the SOAP body element
    ' <Operation> / <Operation>Response in the service namespace.

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetSessionIDRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetSessionID", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As GetSessionIDRequestBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetSessionIDResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetSessionIDResponse", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As GetSessionIDResponseBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class AuthRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="Auth", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As AuthRequestBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class AuthResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="AuthResponse", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As AuthResponseBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetLicenseRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetLicense", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As GetLicenseRequestBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetLicenseResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetLicenseResponse", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As GetLicenseResponseBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class HasLicenseRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="HasLicense", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As HasLicenseRequestBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class HasLicenseResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="HasLicenseResponse", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As HasLicenseResponseBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class CheckLicenseRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="CheckLicense", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As CheckLicenseRequestBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class CheckLicenseResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="CheckLicenseResponse", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As CheckLicenseResponseBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class StoreValuesRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="StoreValues", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As StoreValuesRequestBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class StoreValuesResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="StoreValuesResponse", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As StoreValuesResponseBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetCustomersRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetCustomers", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As GetCustomersRequestBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetCustomersResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetCustomersResponse", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As GetCustomersResponseBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class PCCheckLicensesRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="PCCheckLicenses", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As PCCheckLicensesRequestBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class PCCheckLicensesResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="PCCheckLicensesResponse", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As PCCheckLicensesResponseBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class PCStoreValuesRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="PCStoreValues", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As PCStoreValuesRequestBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class PCStoreValuesResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="PCStoreValuesResponse", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As PCStoreValuesResponseBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class PCInvalidateLicenseRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="PCInvalidateLicense", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As PCInvalidateLicenseRequestBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class PCInvalidateLicenseResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="PCInvalidateLicenseResponse", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As PCInvalidateLicenseResponseBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class PCActivateLicenseRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="PCActivateLicense", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As PCActivateLicenseRequestBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class PCActivateLicenseResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="PCActivateLicenseResponse", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As PCActivateLicenseResponseBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class PCGetProductListRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="PCGetProductList", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As PCGetProductListRequestBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class PCGetProductListResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="PCGetProductListResponse", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As PCGetProductListResponseBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetUpdatableSoftwareListRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetUpdatableSoftwareList", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As GetUpdatableSoftwareListRequestBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetUpdatableSoftwareListResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetUpdatableSoftwareListResponse", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As GetUpdatableSoftwareListResponseBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class DeviceGetInfoRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DeviceGetInfo", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As DeviceGetInfoRequestBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class DeviceGetInfoResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DeviceGetInfoResponse", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As DeviceGetInfoResponseBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SessionIDRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SessionID", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As SessionIDRequestBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SessionIDResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SessionIDResponse", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As SessionIDResponseBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SendMailRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SendMail", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As SendMailRequestBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SendMailResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SendMailResponse", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As SendMailResponseBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class DeviceGetInfoRequestBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public SerialNumber As String
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class GetCustomersRequestBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public AuthCode As String
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class GetSessionIDRequestBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class GetUpdatableSoftwareListRequestBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class PCGetProductListRequestBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class PCInvalidateLicenseRequestBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public Data As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public Message As String
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class SendMailRequestBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public From As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public [To] As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public Subject As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public Body As String
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
        Public IsHTML As Boolean
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public Attachments() As MailAttachment
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class SessionIDRequestBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class GetSessionIDResponseBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetSessionIDResult As String
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class AuthResponseBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public AuthResult() As Byte
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class GetLicenseResponseBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetLicenseResult As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public Message As String
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class HasLicenseResponseBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public HasLicenseResult As String
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class StoreValuesResponseBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class GetCustomersResponseBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetCustomersResult() As CustomerInfo
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class PCCheckLicensesResponseBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public PCCheckLicensesResult() As PCLicenseInfo
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class PCStoreValuesResponseBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class PCInvalidateLicenseResponseBody
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public PCInvalidateLicenseResult As Boolean
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public Message As String
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class PCGetProductListResponseBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public PCGetProductListResult() As PCProductInfo
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class GetUpdatableSoftwareListResponseBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetUpdatableSoftwareListResult As ArrayOfString
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class DeviceGetInfoResponseBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public DeviceGetInfoResult As DeviceInfo
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class SessionIDResponseBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public SessionIDResult As String
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class SendMailResponseBody
    End Class

    ''' <summary>A named value to store (the members are inferred from the name).</summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="KeyValueInfo", [Namespace]:="http://service.ralrovel.net/")>  _
    Public Class KeyValueInfo
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public Key As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public Value As String
    End Class

    ''' <summary>A named value to store (the members are inferred from the name).</summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="PCStoreValue", [Namespace]:="http://service.ralrovel.net/")>  _
    Public Class PCStoreValue
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public Key As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public Value As String
    End Class

End Namespace
