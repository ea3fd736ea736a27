namespace PrireRia.Licensing {
    using System.Diagnostics;
    using System.Runtime.Serialization;
    using System.ServiceModel;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://www.sample-vendor.example/")]
    public class GetRegistrationInfoRequestBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public byte[] token;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=1)]
        public byte[] regKey;
        
        public GetRegistrationInfoRequestBody() {
        }
        
        public GetRegistrationInfoRequestBody(byte[] token, byte[] regKey) {
            this.token = token;
            this.regKey = regKey;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class advRegSvcSoapClient : System.ServiceModel.ClientBase<advRegSvcSoap>, advRegSvcSoap {

        public advRegSvcSoapClient() {
        }

        public advRegSvcSoapClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }

        public advRegSvcSoapClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }

        public advRegSvcSoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }

        public advRegSvcSoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        PrireRia.Licensing.GetRegistrationInfoResponse PrireRia.Licensing.advRegSvcSoap.GetRegistrationInfo(PrireRia.Licensing.GetRegistrationInfoRequest request) {
            return base.Channel.GetRegistrationInfo(request);
        }

        public PrireRia.Licensing.regNfo GetRegistrationInfo(byte[] token, byte[] regKey) {
            PrireRia.Licensing.GetRegistrationInfoRequest inValue = new PrireRia.Licensing.GetRegistrationInfoRequest();
            inValue.Body = new PrireRia.Licensing.GetRegistrationInfoRequestBody();
            inValue.Body.token = token;
            inValue.Body.regKey = regKey;
            PrireRia.Licensing.GetRegistrationInfoResponse retVal = ((PrireRia.Licensing.advRegSvcSoap)(this)).GetRegistrationInfo(inValue);
            return retVal.Body.GetRegistrationInfoResult;
        }
    }
}
