using System;
using System.Collections.Concurrent;
using System.Net.Http;
using AlneBex.Client.Relay;
using AlneBex.Client.Relay.KillSwitch;
using AlneBex.ServiceModel.Http.Requests;
using Ninject;
using Xunit;

namespace AlneBex.Client.Tests
{
    [Collection("Cloud")]
    public class HttpRelayListenerTests
    {
        private readonly CloudFixture cloud;

        public HttpRelayListenerTests(CloudFixture cloud)
        {
            this.cloud = cloud;
        }

        [Fact]
        public void AKillRequestFromAnotherInstanceRaisesTheKillSwitchAndItsOwnDoNot()
        {
            using (var kernel = cloud.CreateKernel())
            {
                var initiators = new BlockingCollection<Guid>();
                kernel.Get<IHttpKillSwitch>().KillEvent += initiator => initiators.Add(initiator);
                var listener = kernel.Get<IHttpRelayListener>();
                listener.Initialize(cloud.Resources(kernel));
                listener.Listen();
                try
                {
                    var other = kernel.Get<IHttpRelayClient>();
                    other.Initialize(cloud.Resources(kernel));
                    var initiator = Guid.NewGuid();
                    for (var attempt = 0; ; attempt++)
                    {
                        try
                        {
                            other.PostAsync<bool>(new KillRequest { Initiator = initiator }, null).Wait();
                            break;
                        }
                        catch (AggregateException e) when (e.InnerException is HttpRequestException && attempt < 50)
                        {
                            System.Threading.Thread.Sleep(200);
                        }
                    }

                    Assert.True(initiators.TryTake(out var killedBy, TimeSpan.FromSeconds(10)));
                    Assert.Equal(initiator, killedBy);
                    Assert.False(initiators.TryTake(out _, TimeSpan.FromSeconds(1)));
                }
                finally
                {
                    listener.Stop();
                }
            }
        }
    }
}
