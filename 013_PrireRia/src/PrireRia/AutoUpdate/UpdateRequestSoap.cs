namespace PrireRia.AutoUpdate
{
    [System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContract(ConfigurationName = "AutoUpdate.UpdateRequestSoap")]
    public interface UpdateRequestSoap
    {
        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/GetLatest", ReplyAction = "*")]
        GetLatestResponse GetLatest(GetLatestRequest request);
    }
}
