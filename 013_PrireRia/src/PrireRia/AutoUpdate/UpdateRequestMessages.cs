namespace PrireRia.AutoUpdate
{
    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public class GetLatestRequest
    {
        [System.ServiceModel.MessageBodyMember(Name = "GetLatest", Namespace = "http://tempuri.org/", Order = 0)]
        public GetLatestRequestBody Body;
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://tempuri.org/")]
    public class GetLatestRequestBody
    {
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string application;
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public class GetLatestResponse
    {
        [System.ServiceModel.MessageBodyMember(Name = "GetLatestResponse", Namespace = "http://tempuri.org/", Order = 0)]
        public GetLatestResponseBody Body;
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://tempuri.org/")]
    public class GetLatestResponseBody
    {
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public UpdateInfo GetLatestResult;
    }

    /// <summary>
    /// The latest published version of an application and where its installer is downloaded from.
    /// </summary>
    [System.Runtime.Serialization.DataContract(Namespace = "http://tempuri.org/")]
    public class UpdateInfo
    {
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string Version;

        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 1)]
        public string DownloadUrl;
    }
}
