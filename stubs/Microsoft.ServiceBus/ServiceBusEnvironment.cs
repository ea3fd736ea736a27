// Stand-in for WindowsAzure.ServiceBus (not served here). A namespace here names an endpoint on
// this machine as host[:port] (the sign-in service hands it out from its settings). There is no
// TLS on this machine, so http(s) addresses are plain http on that port; sb addresses (hybrid
// connections) are served one port above it, as the cloud serves sb and https on separate ports.
using System;

namespace Microsoft.ServiceBus
{
    public static class ServiceBusEnvironment
    {
        public static Uri CreateServiceUri(string scheme, string serviceNamespace, string servicePath)
        {
            var builder = new UriBuilder(scheme + "://" + serviceNamespace);
            if (scheme == "https")
            {
                builder.Scheme = "http";
                builder.Port = new Uri("http://" + serviceNamespace).Port;
            }
            else if (scheme == "sb" && builder.Port > 0)
            {
                builder.Port += 1;
            }
            builder.Path = servicePath ?? string.Empty;
            return builder.Uri;
        }
    }

    /// <summary>Holds the shared access signature a client presents.</summary>
    public class TokenProvider
    {
        private TokenProvider(string sharedAccessSignature)
        {
            SharedAccessSignature = sharedAccessSignature;
        }

        public string SharedAccessSignature { get; }

        public static TokenProvider CreateSharedAccessSignatureTokenProvider(string sharedAccessSignature)
        {
            return new TokenProvider(sharedAccessSignature);
        }
    }
}
