namespace PrireRia.SkuLicense
{
    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public class GetLicenseRequest
    {
        [System.ServiceModel.MessageBodyMember(Name = "GetLicense", Namespace = "https://license.miriren.com/", Order = 0)]
        public GetLicenseRequestBody Body;
    }

    [System.Runtime.Serialization.DataContract(Namespace = "https://license.miriren.com/")]
    public class GetLicenseRequestBody
    {
        [System.Runtime.Serialization.DataMember(Order = 0)]
        public int LicenseID;

        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 1)]
        public string name;
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public class GetLicenseResponse
    {
        [System.ServiceModel.MessageBodyMember(Name = "GetLicenseResponse", Namespace = "https://license.miriren.com/", Order = 0)]
        public GetLicenseResponseBody Body;
    }

    [System.Runtime.Serialization.DataContract(Namespace = "https://license.miriren.com/")]
    public class GetLicenseResponseBody
    {
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public LicenseInfo GetLicenseResult;
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public class GetLicenseForSkuRequest
    {
        [System.ServiceModel.MessageBodyMember(Name = "GetLicenseForSku", Namespace = "https://license.miriren.com/", Order = 0)]
        public GetLicenseForSkuRequestBody Body;
    }

    [System.Runtime.Serialization.DataContract(Namespace = "https://license.miriren.com/")]
    public class GetLicenseForSkuRequestBody
    {
        [System.Runtime.Serialization.DataMember(Order = 0)]
        public int LicenseID;

        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 1)]
        public string name;

        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 2)]
        public string sku;
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public class GetLicenseForSkuResponse
    {
        [System.ServiceModel.MessageBodyMember(Name = "GetLicenseForSkuResponse", Namespace = "https://license.miriren.com/", Order = 0)]
        public GetLicenseForSkuResponseBody Body;
    }

    [System.Runtime.Serialization.DataContract(Namespace = "https://license.miriren.com/")]
    public class GetLicenseForSkuResponseBody
    {
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public LicenseInfo GetLicenseForSkuResult;
    }

    /// <summary>
    /// A licence as parallel lists: Values[i] is the value of Keys[i] (dates as OLE Automation numbers).
    /// </summary>
    [System.Runtime.Serialization.DataContract(Namespace = "https://license.miriren.com/")]
    public class LicenseInfo
    {
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public ArrayOfString Keys;

        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 1)]
        public ArrayOfString Values;
    }

    [System.Runtime.Serialization.CollectionDataContract(Name = "ArrayOfString", Namespace = "https://license.miriren.com/", ItemName = "string")]
    public class ArrayOfString : System.Collections.Generic.List<string>
    {
    }
}
