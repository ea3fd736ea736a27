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
        /// Static and unlocked, shared per company name and CId; concurrent first calls for one key
        /// can race on Add.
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
            if (!cache.ContainsKey(key))
            {
                var client = await authCache.GetClientAsync(config);
                var resources = resourceFactory();
                resources.Initialize(client);
                await resources.AuthenticateAsync();

                var queue = queueFactory();
                queue.Initialize(resources);
                cache.Add(key, queue);
            }

            return cache[key];
        }
    }
}
