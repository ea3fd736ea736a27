using AlneBex.Client.Configuration;
using System;
using System.Collections.Generic;
using System.Threading.Tasks;

namespace AlneBex.Client.Authentication
{
    /// <summary>
    /// One signed-in client per company name and CId for the life of the process; a failed
    /// sign-in is not kept, so the next call tries again.
    /// </summary>
    public class AuthenticationCache : IAuthenticationCache
    {
        private readonly Func<IAuthClient> clientFactory;
        private readonly Dictionary<string, IAuthClient> clients = new Dictionary<string, IAuthClient>();

        public AuthenticationCache(Func<IAuthClient> clientFactory)
        {
            this.clientFactory = clientFactory;
        }

        public async Task<IAuthClient> GetClientAsync(ICompanyConfiguration config)
        {
            var key = $"{config.CompanyName}~{config.CId}";
            lock (clients)
            {
                if (clients.TryGetValue(key, out var cached))
                {
                    return cached;
                }
            }

            var client = clientFactory();
            await client.SignInAsync(config);
            lock (clients)
            {
                clients[key] = client;
            }
            return client;
        }
    }
}
