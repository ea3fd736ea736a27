' Declares a SOAP service contract that a WCF client proxy implements, with three request/response
' operations; each call sends one request object and returns one response object.
Option Strict On
Option Explicit On


Namespace MessageProxy
    
    ''' <summary>
    ''' ConfigurationName is the name that client endpoint settings in configuration must use to
    ''' bind to this contract.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://www.portalvendor.example/", ConfigurationName:="MessageProxy.MessageProxySoap")>  _
    Public Interface MessageProxySoap
        
        ''' <summary>
        ''' ReplyAction "*" makes the client accept a reply whatever its SOAP action header.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.portalvendor.example/GetMessages", ReplyAction:="*")>  _
        Function GetMessages(ByVal request As LinqLayer.MessageProxy.GetMessagesRequest) As LinqLayer.MessageProxy.GetMessagesResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.portalvendor.example/PostMessage", ReplyAction:="*")>  _
        Function PostMessage(ByVal request As LinqLayer.MessageProxy.PostMessageRequest) As LinqLayer.MessageProxy.PostMessageResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.portalvendor.example/PostErrorReport", ReplyAction:="*")>  _
        Function PostErrorReport(ByVal request As LinqLayer.MessageProxy.PostErrorReportRequest) As LinqLayer.MessageProxy.PostErrorReportResponse
        
    End Interface
    
End Namespace
