// Stand-in for WindowsAzure.ServiceBus (not served here): the relay's HTTP endpoint is a plain WCF
// web endpoint on this machine (see ServiceBusEnvironment), so the binding is WCF's own web binding
// and the relay behaviours only carry the token and report the endpoint's state.
using System;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Description;
using System.ServiceModel.Dispatcher;

namespace Microsoft.ServiceBus
{
    public class WebHttpRelayBinding : WebHttpBinding
    {
        /// <summary>
        /// Every request body reaches the service as a raw stream, whatever its type; the listener
        /// binds to the address's own host (127.0.0.1 here), not to every interface.
        /// </summary>
        public WebHttpRelayBinding()
        {
            ContentTypeMapper = new RawContentTypeMapper();
            HostNameComparisonMode = HostNameComparisonMode.Exact;
        }

        private class RawContentTypeMapper : WebContentTypeMapper
        {
            public override WebContentFormat GetMessageFormatForContentType(string contentType) => WebContentFormat.Raw;
        }
    }

    public class TransportClientEndpointBehavior : IEndpointBehavior
    {
        public TransportClientEndpointBehavior(TokenProvider tokenProvider)
        {
            TokenProvider = tokenProvider;
        }

        public TokenProvider TokenProvider { get; }

        public void AddBindingParameters(ServiceEndpoint endpoint, BindingParameterCollection bindingParameters) { }

        public void ApplyClientBehavior(ServiceEndpoint endpoint, ClientRuntime clientRuntime) { }

        public void ApplyDispatchBehavior(ServiceEndpoint endpoint, EndpointDispatcher endpointDispatcher) { }

        public void Validate(ServiceEndpoint endpoint) { }
    }

    /// <summary>Online when the endpoint's listener opens; Offline when it closes or faults.</summary>
    public class ConnectionStatusBehavior : IEndpointBehavior
    {
        public event EventHandler Online;

        public event EventHandler Offline;

        public void AddBindingParameters(ServiceEndpoint endpoint, BindingParameterCollection bindingParameters) { }

        public void ApplyClientBehavior(ServiceEndpoint endpoint, ClientRuntime clientRuntime) { }

        public void ApplyDispatchBehavior(ServiceEndpoint endpoint, EndpointDispatcher endpointDispatcher)
        {
            var dispatcher = endpointDispatcher.ChannelDispatcher;
            dispatcher.Opened += (sender, e) => Online?.Invoke(this, EventArgs.Empty);
            dispatcher.Closed += (sender, e) => Offline?.Invoke(this, EventArgs.Empty);
            dispatcher.Faulted += (sender, e) => Offline?.Invoke(this, EventArgs.Empty);
        }

        public void Validate(ServiceEndpoint endpoint) { }
    }
}
