using AlneBex.Client.Authentication;
using System.Collections.Generic;
using System.Threading.Tasks;

namespace AlneBex.Client.Azure
{
    /// <summary>
    /// The relay and queue resources the sign-in service grants the company, with their tokens.
    /// </summary>
    public interface IAzureResources
    {
        void Initialize(IAuthClient authClient);

        /// <summary>Fetches the company's namespaces, resources and fresh tokens.</summary>
        Task AuthenticateAsync();

        /// <summary>True while resources are held and none of their tokens has expired.</summary>
        bool IsAuthenticated { get; }

        string RelayNamespace { get; }

        string ServiceBusNamespace { get; }

        IList<AzureResource> RelayResources { get; }

        IList<AzureResource> HybridConnectionResources { get; }

        IList<AzureResource> ServiceBusResources { get; }
    }
}
