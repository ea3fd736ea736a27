using AlneBex.Client.Authentication;
using AlneBex.Client.Azure;
using AlneBex.Client.Configuration;
using System;
using System.Collections.Generic;
using System.Threading.Tasks;

namespace AlneBex.Client.Queue.Factory
{
    public class ServiceBusQueueFactory : IServiceBusQueueFactory
    {
        private readonly IAuthenticationCache authCache;
        private readonly Func<IServiceBusQueue> queueFactory;
        private readonly Func<IAzureResources> resourceFactory;
        /// <summary>
        /// Static, shared per company name and CId; reads and writes are locked on the dictionary,
        /// and the first queue added for a key is kept.
        /// </summary>
        private static Dictionary<string, IServiceBusQueue> cache = new Dictionary<string, IServiceBusQueue>();

        public ServiceBusQueueFactory(
            IAuthenticationCache authCache,
            Func<IAzureResources> resourceFactory,
            Func<IServiceBusQueue> queueFactory)
        {
            this.authCache = authCache;
            this.resourceFactory = resourceFactory;
            this.queueFactory = queueFactory;
        }

        public async Task<IServiceBusQueue> CreateQueueAsync(ICompanyConfiguration config)
        {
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

                var queue = queueFactory();
                queue.Initialize(resources);
                lock (cache)
                {
                    if (!cache.ContainsKey(key))
                    {
                        cache.Add(key, queue);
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
