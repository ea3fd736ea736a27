using Microsoft.ServiceBus;
using AlneBex.Client.Azure;
using AlneBex.Client.Extensions;
using AlneBex.Client.Http;
using AlneBex.ServiceModel.Http.Requests;
using System;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Reflection;
using System.Threading.Tasks;

namespace AlneBex.Client.Relay
{
    public class HttpRelayClient : HttpService, IHttpRelayClient
    {
        private IAzureResources azureResources;

        public HttpRelayClient()
        {
        }

        public void Initialize(IAzureResources azureResources)
        {
            this.azureResources = azureResources;
        }

        protected string GetAuthenticationHeader()
        {
            return azureResources.RelayResources.FirstOrDefault().Token.TokenString;
        }

        protected override async Task GetHeaders<TResponse>(System.Net.Http.Headers.HttpRequestHeaders headers)
        {
            await base.GetHeaders<TResponse>(headers);

            if (!azureResources.IsAuthenticated)
                await azureResources.AuthenticateAsync();

            var token = azureResources.RelayResources.HttpRelay().Token.TokenString;

            if (token.StartsWith("SharedAccessSignature "))
                token = token.Substring("SharedAccessSignature ".Length);

            headers.Authorization = new System.Net.Http.Headers.AuthenticationHeaderValue("SharedAccessSignature", token);
        }

        protected override async Task<Uri> GetUri(IRestRequest request)
        {
            var route = request.GetType().GetCustomAttribute<RequestRouteAttribute>();

            if (route == null)
            {
                var routedInterface = request.GetType().GetInterfaces().
                                                                              Where(x => x.GetCustomAttribute<RequestRouteAttribute>() != null).
                                                                              FirstOrDefault();

                if (routedInterface == null)
                    throw new InvalidOperationException("Could not locate resource uri.");

                route = routedInterface.GetCustomAttribute<RequestRouteAttribute>();
            }

            if(!azureResources.IsAuthenticated)
                await azureResources.AuthenticateAsync();

            return ServiceBusEnvironment.CreateServiceUri("https",
                azureResources.RelayNamespace,
                RequestRouteAttribute.Combine(azureResources.RelayResources?.FirstOrDefault()?.ResourceName, InjectProperties(request, route)));
        }
    }
}
