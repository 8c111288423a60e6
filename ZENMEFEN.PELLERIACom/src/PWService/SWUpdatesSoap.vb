' Declares a friend-only WCF contract for a single update-check operation, offered both as a
' blocking call and in the Begin/End asynchronous pattern. BeginCheckUpdates starts the call and
' returns an IAsyncResult. EndCheckUpdates must then be called with that result to obtain the
' response or to raise the failure.
Option Strict Off
Option Explicit On

Imports System

Namespace PWService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://service.ralrovel.net/", ConfigurationName:="PWService.SWUpdatesSoap")>  _
    Friend Interface SWUpdatesSoap
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/CheckUpdates", ReplyAction:="*")>  _
        Function CheckUpdates(ByVal request As ZENMEFEN.PELLERIACom.PWService.CheckUpdatesRequest) As ZENMEFEN.PELLERIACom.PWService.CheckUpdatesResponse
        
        ''' <summary>
        ''' With AsyncPattern set, WCF treats this method and EndCheckUpdates as one asynchronous
        ''' form of CheckUpdates. It finds the End method by name, which is why that method carries
        ''' no attribute.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://service.ralrovel.net/CheckUpdates", ReplyAction:="*", AsyncPattern:=True)>  _
        Function BeginCheckUpdates(ByVal request As ZENMEFEN.PELLERIACom.PWService.CheckUpdatesRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndCheckUpdates(ByVal result As System.IAsyncResult) As ZENMEFEN.PELLERIACom.PWService.CheckUpdatesResponse
    End Interface
    
End Namespace
