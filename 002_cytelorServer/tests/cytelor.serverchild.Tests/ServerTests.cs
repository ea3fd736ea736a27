using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.ServiceModel;
using System.Threading;
using cytelor.ManagementContract;
using cytelor.Server.Management;
using Xunit;

namespace cytelor.Server.Tests
{
    [Collection("server")]
    public class ServerTests
    {
        private readonly ServerEnvironment environment;

        public ServerTests(ServerEnvironment environment)
        {
            this.environment = environment;
        }

        [CallbackBehavior(UseSynchronizationContext = false, ConcurrencyMode = ConcurrencyMode.Multiple)]
        private class Callback : IManagementCallback
        {
            public readonly List<Tuple<string, ConfigStatus>> Statuses = new List<Tuple<string, ConfigStatus>>();

            public void Log(string message, string error)
            {
            }

            public void StatusChanged(string ConfigName, ConfigStatus status)
            {
                lock (Statuses) Statuses.Add(Tuple.Create(ConfigName, status));
            }

            public bool Saw(string name, ConfigStatus status)
            {
                lock (Statuses) return Statuses.Contains(Tuple.Create(name, status));
            }
        }

        // Mono's WCF serves the contract's plain operations and delivers the callbacks over NetTcp,
        // but it takes each callback's reply for a new request ("DispatchOperation '*' ... requires
        // Invoker"), after which the client's next call times out; its Task-returning operations
        // never complete. So this client calls plain operations only, all before the first status
        // change, and the parent starts and stops the child as its host does.
        [Fact]
        public void ParentStartsAndStopsTheChildOfAConfigSetOverLoopbackAndTheManagerSeesItsStatus()
        {
            var address = $"net.tcp://localhost:{ServerEnvironment.FreePort()}/ManagementService";
            var host = new ServiceHost(typeof(ManagementService), new Uri(address));
            host.AddServiceEndpoint(typeof(IManagementService), new NetTcpBinding(SecurityMode.None), "");
            host.Open();
            var callback = new Callback();
            var client = new ManagementServiceClient(new InstanceContext(callback), new NetTcpBinding(SecurityMode.None), new EndpointAddress(address));
            try
            {
                Assert.True(client.Subscribe());
                client.SetSqlConfigurations(new List<SQLConfig> { ServerEnvironment.Company("loopbackco", ServerEnvironment.SqlStandIn) });
                Assert.Equal("loopbackco", client.GetConfigName("127.0.0.1", ServerEnvironment.SqlStandIn, "PelriNorPro"));

                cytelorStartUp.StartAllServices();
                environment.WaitUntil(() => callback.Saw("loopbackco", ConfigStatus.Connected), "Connected");
                Assert.Equal(ConfigStatus.Connected, cytelorStartUp.GetConfigStatus("loopbackco"));

                cytelorStartUp.StopAllServices();
                environment.WaitUntil(() => callback.Saw("loopbackco", ConfigStatus.Stopped), "Stopped");
                Assert.True(callback.Saw("loopbackco", ConfigStatus.Disconnected));
            }
            finally
            {
                client.Abort();
                host.Abort();
            }
        }

        [Fact]
        public async System.Threading.Tasks.Task SqlConfigurationsRoundTripThroughTheRegistry()
        {
            var service = new ManagementService();
            var full = ServerEnvironment.Company("roundtripfull", "DORMETROSYSTEMS");
            var blank = new SQLConfig { Display = "roundtripblank", Server = "sqlhost" };

            service.SetSqlConfigurations(new List<SQLConfig> { full, blank });
            var configs = await service.GetSqlConfigurations();

            Assert.Equal(new[] { "roundtripblank", "roundtripfull" }, configs.Select(x => x.Display).OrderBy(x => x));
            var read = configs.Single(x => x.Display == "roundtripfull");
            Assert.Equal(new[] { full.Server, full.Instance, full.Database, full.User, full.Password, full.Endpoint },
                new[] { read.Server, read.Instance, read.Database, read.User, read.Password, read.Endpoint });
            Assert.Equal(ConfigStatus.None, read.Status);
            // Values left empty are not stored and come back as the defaults.
            var defaults = configs.Single(x => x.Display == "roundtripblank");
            Assert.Equal("sqlhost", defaults.Server);
            Assert.Equal("PelriNorPro", defaults.Database);

            service.SetSqlConfigurations(new List<SQLConfig> { blank });
            Assert.Equal(new[] { "roundtripblank" }, (await service.GetSqlConfigurations()).Select(x => x.Display));
        }

        [Fact]
        public void ChildThatCannotReachItsDatabaseExitsWithStartupFailed()
        {
            // A database server that hangs up at once.
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            new Thread(() =>
            {
                try { while (true) listener.AcceptTcpClient().Close(); } catch (SocketException) { }
            }) { IsBackground = true }.Start();
            try
            {
                var port = ((IPEndPoint)listener.LocalEndpoint).Port;
                RegistryHelper.UpdateOrAddConfig(ServerEnvironment.Company("hangupco", "X," + port));

                cytelorStartUp.StartSpecificServer("hangupco");
                environment.WaitUntil(() => cytelorStartUp.GetConfigStatus("hangupco") == ConfigStatus.Faulted, "Faulted");
                lock (environment.Log)
                {
                    // The child got its config and tried to connect before it gave up.
                    Assert.Contains("hangupco : Status Changed: Connecting", environment.Log);
                    Assert.Contains($"hangupco : ProcessShutdown : Exit code {(int)ExitReasons.StartupFailed}", environment.Log);
                }
            }
            finally
            {
                listener.Stop();
            }
        }
    }
}
