namespace PrireRia.Licensing
{
    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public class GetRegistrationInfoRequest
    {
        [System.ServiceModel.MessageBodyMember(Name = "GetRegistrationInfo", Namespace = "http://www.miriren.com/", Order = 0)]
        public GetRegistrationInfoRequestBody Body;
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public class GetRegistrationInfoResponse
    {
        [System.ServiceModel.MessageBodyMember(Name = "GetRegistrationInfoResponse", Namespace = "http://www.miriren.com/", Order = 0)]
        public GetRegistrationInfoResponseBody Body;
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.sample-vendor.example/")]
    public class GetRegistrationInfoResponseBody
    {
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public regNfo GetRegistrationInfoResult;
    }

    /// <summary>
    /// The registration record of a company: Addin6 tells whether the DemandForce add-in is registered.
    /// </summary>
    [System.Runtime.Serialization.DataContract(Namespace = "http://www.sample-vendor.example/")]
    public class regNfo
    {
        [System.Runtime.Serialization.DataMember]
        public bool Addin6;
    }
}
