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
        /// Static, so clients are shared across factory instances per company name and CId; every
        /// access to the dictionary is locked, and when two concurrent first calls for one key both
        /// build a client, the first one stored is kept.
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
            bool cached;
            lock (cache)
            {
                cached = cache.ContainsKey(key);
            }
            if (!cached)
            {
                var client = await authCache.GetClientAsync(config);
                var resources = resourceFactory();
                resources.Initialize(client);
                await resources.AuthenticateAsync();

                var httpClient = clientFactory();
                httpClient.Initialize(resources);
                lock (cache)
                {
                    if (!cache.ContainsKey(key))
                    {
                        cache.Add(key, httpClient);
                    }
                }
            }

            lock (cache)
            {
                return cache[key];
            }
        }
    }
}
