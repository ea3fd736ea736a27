namespace PrireRia.SkuLicense
{
    [System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContract(Namespace = "https://license.miriren.com/", ConfigurationName = "SkuLicense.LicenseSoap")]
    public interface LicenseSoap
    {
        [System.ServiceModel.OperationContract(Action = "https://license.miriren.com/GetLicense", ReplyAction = "*")]
        GetLicenseResponse GetLicense(GetLicenseRequest request);

        [System.ServiceModel.OperationContract(Action = "https://license.miriren.com/GetLicenseForSku", ReplyAction = "*")]
        GetLicenseForSkuResponse GetLicenseForSku(GetLicenseForSkuRequest request);
    }
}
