Option Strict Off
Option Explicit On

Imports System

Namespace PWService

    ''' <summary>
    ''' Client of the SWUpdatesSoap contract. The endpoint comes from the configuration (contract
    ''' "PWService.SWUpdatesSoap"). The public Begin/End pair takes and returns plain values and wraps
    ''' them in the message contract.
    ''' </summary>
    Friend Class SWUpdatesSoapClient
        Inherits System.ServiceModel.ClientBase(Of SWUpdatesSoap)
        Implements SWUpdatesSoap

        Public Sub New()
            MyBase.New
        End Sub

        Function CheckUpdates(ByVal request As CheckUpdatesRequest) As CheckUpdatesResponse Implements SWUpdatesSoap.CheckUpdates
            Return MyBase.Channel.CheckUpdates(request)
        End Function

        Function BeginCheckUpdates(ByVal request As CheckUpdatesRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements SWUpdatesSoap.BeginCheckUpdates
            Return MyBase.Channel.BeginCheckUpdates(request, callback, asyncState)
        End Function

        Public Function BeginCheckUpdates(ByVal SoftwareName As String, ByVal Version As PWVersion, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As New CheckUpdatesRequest
            inValue.Body = New CheckUpdatesRequestBody
            inValue.Body.SoftwareName = SoftwareName
            inValue.Body.Version = Version
            Return CType(Me, SWUpdatesSoap).BeginCheckUpdates(inValue, callback, asyncState)
        End Function

        ''' <summary>Reached only through the interface: the public EndCheckUpdates unwraps its result.</summary>
        Function PWService_SWUpdatesSoap_EndCheckUpdates(ByVal result As System.IAsyncResult) As CheckUpdatesResponse Implements SWUpdatesSoap.EndCheckUpdates
            Return MyBase.Channel.EndCheckUpdates(result)
        End Function

        Public Function EndCheckUpdates(ByVal result As System.IAsyncResult) As SoftwareUpdateResultInfo
            Return CType(Me, SWUpdatesSoap).EndCheckUpdates(result).Body.CheckUpdatesResult
        End Function
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class CheckUpdatesRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="CheckUpdates", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As CheckUpdatesRequestBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class CheckUpdatesRequestBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public SoftwareName As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public Version As PWVersion
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class CheckUpdatesResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="CheckUpdatesResponse", [Namespace]:="http://service.ralrovel.net/", Order:=0)>  _
        Public Body As CheckUpdatesResponseBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://service.ralrovel.net/")>  _
    Public Class CheckUpdatesResponseBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public CheckUpdatesResult As SoftwareUpdateResultInfo
    End Class

    ''' <summary>Version as the service numbers it: AutoUpdate fills Revision from the assembly's Build and Build from its Revision.</summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="PWVersion", [Namespace]:="http://service.ralrovel.net/")>  _
    Public Class PWVersion
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=0)>  _
        Public Major As Integer

        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=1)>  _
        Public Minor As Integer

        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=2)>  _
        Public Revision As Integer

        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=3)>  _
        Public Build As Integer
    End Class

    ''' <summary>Updates lists the newer versions, oldest first; DownloadURL is the installer of the latest.</summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="SoftwareUpdateResultInfo", [Namespace]:="http://service.ralrovel.net/")>  _
    Public Class SoftwareUpdateResultInfo
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=0)>  _
        Public UpdatesAvailable As Boolean

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public Updates() As SoftwareUpdateInfo

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public DownloadURL As String
    End Class

    ''' <summary>One version; Changelog and Bugfixes hold CRLF-separated lines.</summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="SoftwareUpdateInfo", [Namespace]:="http://service.ralrovel.net/")>  _
    Public Class SoftwareUpdateInfo
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public Version As PWVersion

        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=1)>  _
        Public ReleaseDate As Date

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public Changelog As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public Bugfixes As String
    End Class

End Namespace
