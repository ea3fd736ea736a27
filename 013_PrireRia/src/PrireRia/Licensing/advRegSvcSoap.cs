namespace PrireRia.Licensing
{
    [System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContract(Namespace = "http://www.miriren.com/", ConfigurationName = "Licensing.advRegSvcSoap")]
    public interface advRegSvcSoap
    {
        [System.ServiceModel.OperationContract(Action = "http://www.miriren.com/GetRegistrationInfo", ReplyAction = "*")]
        GetRegistrationInfoResponse GetRegistrationInfo(GetRegistrationInfoRequest request);
    }
}
