namespace PrireRia.MessageProxy
{
    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public class GetMessagesRequest
    {
        [System.ServiceModel.MessageBodyMember(Name = "GetMessages", Namespace = "http://www.miriren.com/", Order = 0)]
        public GetMessagesRequestBody Body;
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.miriren.com/")]
    public class GetMessagesRequestBody
    {
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string credentials;
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public class GetMessagesResponse
    {
        [System.ServiceModel.MessageBodyMember(Name = "GetMessagesResponse", Namespace = "http://www.miriren.com/", Order = 0)]
        public GetMessagesResponseBody Body;
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.miriren.com/")]
    public class GetMessagesResponseBody
    {
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string GetMessagesResult;
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public class PostMessageRequest
    {
        [System.ServiceModel.MessageBodyMember(Name = "PostMessage", Namespace = "http://www.miriren.com/", Order = 0)]
        public PostMessageRequestBody Body;
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.miriren.com/")]
    public class PostMessageRequestBody
    {
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string credentials;

        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 1)]
        public string message;

        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 2)]
        public string source;
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public class PostMessageResponse
    {
        [System.ServiceModel.MessageBodyMember(Name = "PostMessageResponse", Namespace = "http://www.miriren.com/", Order = 0)]
        public PostMessageResponseBody Body;
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.miriren.com/")]
    public class PostMessageResponseBody
    {
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public class PostErrorReportRequest
    {
        [System.ServiceModel.MessageBodyMember(Name = "PostErrorReport", Namespace = "http://www.miriren.com/", Order = 0)]
        public PostErrorReportRequestBody Body;
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.miriren.com/")]
    public class PostErrorReportRequestBody
    {
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string company;

        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 1)]
        public string workstation;

        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 2)]
        public string user;

        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 3)]
        public string type;

        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 4)]
        public string description;

        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 5)]
        public string stack;

        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 6)]
        public string assembly;

        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 7)]
        public string version;

        [System.Runtime.Serialization.DataMember(IsRequired = true, Order = 8)]
        public System.DateTime date;
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public class PostErrorReportResponse
    {
        [System.ServiceModel.MessageBodyMember(Name = "PostErrorReportResponse", Namespace = "http://www.miriren.com/", Order = 0)]
        public PostErrorReportResponseBody Body;
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.miriren.com/")]
    public class PostErrorReportResponseBody
    {
    }
}
