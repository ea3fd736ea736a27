namespace PrireRia.MessageProxy
{
    [System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContract(Namespace = "http://www.miriren.com/", ConfigurationName = "MessageProxy.MessageProxySoap")]
    public interface MessageProxySoap
    {
        [System.ServiceModel.OperationContract(Action = "http://www.miriren.com/GetMessages", ReplyAction = "*")]
        GetMessagesResponse GetMessages(GetMessagesRequest request);

        [System.ServiceModel.OperationContract(Action = "http://www.miriren.com/PostMessage", ReplyAction = "*")]
        PostMessageResponse PostMessage(PostMessageRequest request);

        [System.ServiceModel.OperationContract(Action = "http://www.miriren.com/PostErrorReport", ReplyAction = "*")]
        PostErrorReportResponse PostErrorReport(PostErrorReportRequest request);
    }
}
