using AlneBex.Client.Configuration;
using System.Threading.Tasks;

namespace AlneBex.Client.Relay.Factory
{
    public interface IHttpRelayClientFactory
    {
        Task<IHttpRelayClient> CreateClientAsync(ICompanyConfiguration config);
    }
}
