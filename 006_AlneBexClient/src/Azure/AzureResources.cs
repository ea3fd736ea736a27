using AlneBex.Client.Authentication;
using AlneBex.ServiceModel.Azure;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;

namespace AlneBex.Client.Azure
{
    public class AzureResources : IAzureResources
    {
        /// <summary>A token this close to its expiry counts as expired, so it is renewed in time.</summary>
        private static readonly TimeSpan ExpiryMargin = TimeSpan.FromMinutes(1);

        private IAuthClient authClient;

        public string RelayNamespace { get; private set; }

        public string ServiceBusNamespace { get; private set; }

        public IList<AzureResource> RelayResources { get; private set; } = new List<AzureResource>();

        public IList<AzureResource> HybridConnectionResources { get; private set; } = new List<AzureResource>();

        public IList<AzureResource> ServiceBusResources { get; private set; } = new List<AzureResource>();

        public bool IsAuthenticated
        {
            get
            {
                var all = RelayResources.Concat(HybridConnectionResources).Concat(ServiceBusResources).ToList();
                return all.Count > 0 && all.All(r => r.Token.ExpiresOn > DateTime.UtcNow + ExpiryMargin);
            }
        }

        public void Initialize(IAuthClient authClient)
        {
            this.authClient = authClient;
        }

        public async Task AuthenticateAsync()
        {
            var grant = await authClient.GetResourcesAsync();

            RelayNamespace = grant.RelayNamespace;
            ServiceBusNamespace = grant.ServiceBusNamespace;
            RelayResources = grant.Resources.Where(r => r.Type == ResourceType.HttpRelay).ToList();
            HybridConnectionResources = grant.Resources.Where(r => r.Type == ResourceType.HybridConnection).ToList();
            ServiceBusResources = grant.Resources.Where(r => r.Type == ResourceType.Queue).ToList();
        }
    }
}
