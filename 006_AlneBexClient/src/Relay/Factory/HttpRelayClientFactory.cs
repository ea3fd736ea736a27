using AlneBex.Client.Authentication;
using AlneBex.Client.Azure;
using AlneBex.Client.Configuration;
using System;
using System.Collections.Generic;
using System.Threading.Tasks;

namespace AlneBex.Client.Relay.Factory
{
    public class HttpRelayClientFactory : IHttpRelayClientFactory
    {
        private readonly IAuthenticationCache authCache;
        private readonly Func<IHttpRelayClient> clientFactory;
        private readonly Func<IAzureResources> resourceFactory;
        /// <summary>
        /// Static, so clients are shared across factory instances per company name and CId; the
        /// dictionary is not locked, and two concurrent first calls for one key can both build a
        /// client and the second Add then throws.
        /// </summary>
        private static Dictionary<string, IHttpRelayClient> cache = new Dictionary<string, IHttpRelayClient>();

        public HttpRelayClientFactory(
            IAuthenticationCache authCache,
            Func<IAzureResources> resourceFactory,
            Func<IHttpRelayClient> clientFactory)
        {
            this.authCache = authCache;
            this.resourceFactory = resourceFactory;
            this.clientFactory = clientFactory;
        }

        public async Task<IHttpRelayClient> CreateClientAsync(ICompanyConfiguration config)
        {
            // The same company name and CId always map to the same cached client for the life of
            // the process.
            var key = $"{config.CompanyName}~{config.CId}";
            if (!cache.ContainsKey(key))
            {
                var client = await authCache.GetClientAsync(config);
                var resources = resourceFactory();
                resources.Initialize(client);
                await resources.AuthenticateAsync();

                var httpClient = clientFactory();
                httpClient.Initialize(resources);
                cache.Add(key, httpClient);
            }

            return cache[key];
        }
    }
}
