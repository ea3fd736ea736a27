using AlneBex.Client.Azure;
using AlneBex.ServiceModel.Azure;
using System.Collections.Generic;
using System.Linq;

namespace AlneBex.Client.Extensions
{
    public static class AzureResourceExtensions
    {
        /// <summary>The resource the service's HTTP endpoint is relayed through, or null.</summary>
        public static AzureResource HttpRelay(this IEnumerable<AzureResource> resources)
        {
            return resources.FirstOrDefault(r => r.Type == ResourceType.HttpRelay);
        }
    }
}
