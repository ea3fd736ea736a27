namespace PrireRia.AutoUpdate {
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class UpdateRequestSoapClient : System.ServiceModel.ClientBase<PrireRia.AutoUpdate.UpdateRequestSoap>, PrireRia.AutoUpdate.UpdateRequestSoap {

        public UpdateRequestSoapClient() {
        }

        public UpdateRequestSoapClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }

        public UpdateRequestSoapClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }

        public UpdateRequestSoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }

        public UpdateRequestSoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        PrireRia.AutoUpdate.GetLatestResponse PrireRia.AutoUpdate.UpdateRequestSoap.GetLatest(PrireRia.AutoUpdate.GetLatestRequest request) {
            return base.Channel.GetLatest(request);
        }

        public PrireRia.AutoUpdate.UpdateInfo GetLatest(string application) {
            PrireRia.AutoUpdate.GetLatestRequest inValue = new PrireRia.AutoUpdate.GetLatestRequest();
            inValue.Body = new PrireRia.AutoUpdate.GetLatestRequestBody();
            inValue.Body.application = application;
            PrireRia.AutoUpdate.GetLatestResponse retVal = ((PrireRia.AutoUpdate.UpdateRequestSoap)(this)).GetLatest(inValue);
            return retVal.Body.GetLatestResult;
        }
    }
}
