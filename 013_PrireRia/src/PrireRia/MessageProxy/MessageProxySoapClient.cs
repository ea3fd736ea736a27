using System.Xml.Serialization;

namespace PrireRia.MessageProxy {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    public class MessageProxySoapClient : System.ServiceModel.ClientBase<MessageProxySoap>, MessageProxySoap {
        
        public MessageProxySoapClient() {
        }
        
        public MessageProxySoapClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public MessageProxySoapClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public MessageProxySoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public MessageProxySoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        PrireRia.MessageProxy.GetMessagesResponse MessageProxySoap.GetMessages(PrireRia.MessageProxy.GetMessagesRequest request) {
            return base.Channel.GetMessages(request);
        }

        public string GetMessages(string credentials) {
            PrireRia.MessageProxy.GetMessagesRequest inValue = new PrireRia.MessageProxy.GetMessagesRequest();
            inValue.Body = new PrireRia.MessageProxy.GetMessagesRequestBody();
            inValue.Body.credentials = credentials;
            PrireRia.MessageProxy.GetMessagesResponse retVal = ((MessageProxySoap)(this)).GetMessages(inValue);
            return retVal.Body.GetMessagesResult;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        PrireRia.MessageProxy.PostMessageResponse MessageProxySoap.PostMessage(PrireRia.MessageProxy.PostMessageRequest request) {
            return base.Channel.PostMessage(request);
        }
        
        public void PostMessage(string credentials, string message, string source) {
            PrireRia.MessageProxy.PostMessageRequest inValue = new PrireRia.MessageProxy.PostMessageRequest();
            inValue.Body = new PrireRia.MessageProxy.PostMessageRequestBody();
            inValue.Body.credentials = credentials;
            inValue.Body.message = message;
            inValue.Body.source = source;
            ((MessageProxySoap)(this)).PostMessage(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        PrireRia.MessageProxy.PostErrorReportResponse MessageProxySoap.PostErrorReport(PrireRia.MessageProxy.PostErrorReportRequest request) {
            return base.Channel.PostErrorReport(request);
        }
        
        public void PostErrorReport(string company, string workstation, string user, string type, string description, string stack, string assembly, string version, System.DateTime date) {
            PrireRia.MessageProxy.PostErrorReportRequest inValue = new PrireRia.MessageProxy.PostErrorReportRequest();
            inValue.Body = new PrireRia.MessageProxy.PostErrorReportRequestBody();
            inValue.Body.company = company;
            inValue.Body.workstation = workstation;
            inValue.Body.user = user;
            inValue.Body.type = type;
            inValue.Body.description = description;
            inValue.Body.stack = stack;
            inValue.Body.assembly = assembly;
            inValue.Body.version = version;
            inValue.Body.date = date;
            ((MessageProxySoap)(this)).PostErrorReport(inValue);
        }
    }
}
