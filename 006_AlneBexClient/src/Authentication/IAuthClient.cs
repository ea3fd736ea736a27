using AlneBex.Client.Azure;
using AlneBex.Client.Configuration;
using System.Threading.Tasks;

namespace AlneBex.Client.Authentication
{
    /// <summary>
    /// A company's session with the cloud sign-in service, which hands out its relay and queue
    /// resources.
    /// </summary>
    public interface IAuthClient
    {
        ICompanyConfiguration Configuration { get; }

        Task SignInAsync(ICompanyConfiguration configuration);

        /// <summary>Signs in again first when the session has expired.</summary>
        Task<ResourceGrant> GetResourcesAsync();
    }

    public interface IAuthenticationCache
    {
        /// <summary>The company's signed-in client, signing in on first use.</summary>
        Task<IAuthClient> GetClientAsync(ICompanyConfiguration config);
    }
}
