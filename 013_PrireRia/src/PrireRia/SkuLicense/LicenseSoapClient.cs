namespace PrireRia.SkuLicense {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    public class LicenseSoapClient : System.ServiceModel.ClientBase<LicenseSoap>, LicenseSoap {
        
        public LicenseSoapClient() {
        }
        
        public LicenseSoapClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public LicenseSoapClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public LicenseSoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public LicenseSoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        PrireRia.SkuLicense.GetLicenseResponse LicenseSoap.GetLicense(PrireRia.SkuLicense.GetLicenseRequest request) {
            return base.Channel.GetLicense(request);
        }
        
        public PrireRia.SkuLicense.LicenseInfo GetLicense(int LicenseID, string name) {
            PrireRia.SkuLicense.GetLicenseRequest inValue = new PrireRia.SkuLicense.GetLicenseRequest();
            inValue.Body = new PrireRia.SkuLicense.GetLicenseRequestBody();
            inValue.Body.LicenseID = LicenseID;
            inValue.Body.name = name;
            PrireRia.SkuLicense.GetLicenseResponse retVal = ((LicenseSoap)(this)).GetLicense(inValue);
            return retVal.Body.GetLicenseResult;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        PrireRia.SkuLicense.GetLicenseForSkuResponse LicenseSoap.GetLicenseForSku(PrireRia.SkuLicense.GetLicenseForSkuRequest request) {
            return base.Channel.GetLicenseForSku(request);
        }
        
        public PrireRia.SkuLicense.LicenseInfo GetLicenseForSku(int LicenseID, string name, string sku) {
            PrireRia.SkuLicense.GetLicenseForSkuRequest inValue = new PrireRia.SkuLicense.GetLicenseForSkuRequest();
            inValue.Body = new PrireRia.SkuLicense.GetLicenseForSkuRequestBody();
            inValue.Body.LicenseID = LicenseID;
            inValue.Body.name = name;
            inValue.Body.sku = sku;
            PrireRia.SkuLicense.GetLicenseForSkuResponse retVal = ((LicenseSoap)(this)).GetLicenseForSku(inValue);
            return retVal.Body.GetLicenseForSkuResult;
        }
    }
}
