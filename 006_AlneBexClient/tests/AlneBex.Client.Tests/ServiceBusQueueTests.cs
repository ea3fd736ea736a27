using System;
using System.Collections.Generic;
using AlneBex.Client.Queue;
using Microsoft.ServiceBus;
using Microsoft.ServiceBus.Messaging;
using Ninject;
using Xunit;

namespace AlneBex.Client.Tests
{
    [Collection("Cloud")]
    public class ServiceBusQueueTests
    {
        private readonly CloudFixture cloud;

        public ServiceBusQueueTests(CloudFixture cloud)
        {
            this.cloud = cloud;
        }

        [Fact]
        public void AQueuedMessageIsCompletedByTheFirstHandlerThatTakesIt()
        {
            using (var kernel = cloud.CreateKernel())
            {
                var resources = cloud.Resources(kernel);
                var queue = kernel.Get<IServiceBusQueue>();
                queue.Initialize(resources);
                var seen = new List<string>();
                var taken = new System.Threading.ManualResetEventSlim();
                queue.Register(new Handler(message => { seen.Add("declined " + message.Label); return false; }))
                     .Register(new Handler(message => { seen.Add("taken " + message.Body); taken.Set(); return true; }))
                     .Register(new Handler(message => { seen.Add("never"); return true; }));
                queue.Start();
                try
                {
                    queue.SendAsync(new BrokeredMessage("{\"JobType\":\"contact_updated\"}") { Label = "/job_request/" }).Wait();

                    Assert.True(taken.Wait(TimeSpan.FromSeconds(15)));
                }
                finally
                {
                    queue.Stop();
                }
                Assert.Equal(new[] { "declined /job_request/", "taken {\"JobType\":\"contact_updated\"}" }, seen);

                var queueAddress = ServiceBusEnvironment.CreateServiceUri("sb", resources.ServiceBusNamespace, string.Empty);
                Assert.Null(MessagingFactory.Create(queueAddress, null).CreateQueueClient(resources.ServiceBusResources[0].ResourceName).Receive(TimeSpan.Zero));
            }
        }

        private class Handler : IBrokeredMessageHandler
        {
            private readonly Func<BrokeredWrapper, bool> handle;

            public Handler(Func<BrokeredWrapper, bool> handle)
            {
                this.handle = handle;
            }

            public bool Handle(BrokeredWrapper message) => handle(message);
        }
    }
}
