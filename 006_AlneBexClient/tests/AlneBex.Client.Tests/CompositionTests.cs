using System;
using AlneBex.Client.Queue;
using AlneBex.Client.Relay;
using AlneBex.Client.Relay.KillSwitch;
using AlneBex.Client.Transport;
using AlneBex.Jobs;
using Ninject;
using Xunit;

namespace AlneBex.Client.Tests
{
    [Collection("Cloud")]
    public class CompositionTests
    {
        private readonly CloudFixture cloud;

        public CompositionTests(CloudFixture cloud)
        {
            this.cloud = cloud;
        }

        [Fact]
        public void TheModuleResolvesWhatTheServiceAsksFor()
        {
            using (var kernel = cloud.CreateKernel())
            {
                Assert.IsType<HttpRelayListener>(kernel.Get<IHttpRelayListener>());
                Assert.IsType<ServiceBusQueue>(kernel.Get<IServiceBusQueue>());
                Assert.Same(kernel.Get<ITransportListener>(), kernel.Get<ITransportListener>());
                Assert.Same(kernel.Get<IHttpKillSwitch>(), kernel.Get<IHttpKillSwitch>());
                var jobs = kernel.Get<Func<IJob>>();
                Assert.NotSame(jobs(), jobs());
            }
        }
    }
}
