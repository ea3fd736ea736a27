using System;
using System.Collections.Generic;
using System.Diagnostics;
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

        // The parent's management service on a free loopback port, and a client of it as the
        // manager window (016) makes one.
        private static ManagementServiceClient Connect(Callback callback, out ServiceHost host)
        {
            var address = $"net.tcp://localhost:{ServerEnvironment.FreePort()}/ManagementService";
            host = new ServiceHost(typeof(ManagementService), new Uri(address));
            host.AddServiceEndpoint(typeof(ISyncManagementService), new NetTcpBinding(SecurityMode.None), "");
            host.Open();
            return new ManagementServiceClient(new InstanceContext(callback), new NetTcpBinding(SecurityMode.None), new EndpointAddress(address));
        }

        [Fact]
        public void ParentStartsAndStopsTheChildOfAConfigSetOverLoopbackAndTheManagerSeesItsStatus()
        {
            var callback = new Callback();
            var client = Connect(callback, out var host);
            try
            {
                Assert.True(client.Subscribe());
                client.SetSqlConfigurations(new List<SQLConfig> { ServerEnvironment.Company("loopbackco", ServerEnvironment.SqlStandIn) });
                Assert.Equal("loopbackco", client.GetConfigName("127.0.0.1", ServerEnvironment.SqlStandIn, "PelriNorPro"));

                client.StartService();
                environment.WaitUntil(() => callback.Saw("loopbackco", ConfigStatus.Connected), "Connected");
                // Calls after a callback still get their replies.
                Assert.Equal(ConfigStatus.Connected, client.GetConfigStatus("loopbackco"));

                client.StopService();
                environment.WaitUntil(() => callback.Saw("loopbackco", ConfigStatus.Stopped), "Stopped");
                Assert.True(callback.Saw("loopbackco", ConfigStatus.Disconnected));
                Assert.True(client.Unsubscribe());
            }
            finally
            {
                client.Abort();
                host.Abort();
            }
        }

        [Fact]
        public async System.Threading.Tasks.Task SqlConfigurationsRoundTripOverLoopback()
        {
            var client = Connect(new Callback(), out var host);
            try
            {
                var full = ServerEnvironment.Company("roundtripfull", "DORMETROSYSTEMS");
                var blank = new SQLConfig { Display = "roundtripblank", Server = "sqlhost" };

                client.SetSqlConfigurations(new List<SQLConfig> { full, blank });
                var configs = await client.GetSqlConfigurations();

                Assert.Equal(new[] { "roundtripblank", "roundtripfull" }, configs.Select(x => x.Display).OrderBy(x => x));
                var read = configs.Single(x => x.Display == "roundtripfull");
                Assert.Equal(new[] { full.Server, full.Instance, full.Database, full.User, full.Password, full.Endpoint },
                    new[] { read.Server, read.Instance, read.Database, read.User, read.Password, read.Endpoint });
                Assert.Equal(ConfigStatus.None, read.Status);
                // Values left empty are not stored and come back as the defaults.
                var defaults = configs.Single(x => x.Display == "roundtripblank");
                Assert.Equal("sqlhost", defaults.Server);
                Assert.Equal("PelriNorPro", defaults.Database);

                full.Database = "OtherDb";
                await client.UpdateOrAddSqlConfig(full);
                await client.DeleteConfig("roundtripblank");
                Assert.Equal("OtherDb", (await client.GetSqlConfigurations()).Single().Database);

                client.SetSqlConfigurations(new List<SQLConfig> { blank });
                Assert.Equal(new[] { "roundtripblank" }, (await client.GetSqlConfigurations()).Select(x => x.Display));
            }
            finally
            {
                client.Abort();
                host.Abort();
            }
        }

        [Fact]
        public void ChildThatEndsBeforeItsEntryIsAddedIsSeenToEnd()
        {
            RegistryHelper.UpdateOrAddConfig(ServerEnvironment.Company("shortlivedco", ServerEnvironment.SqlStandIn));
            // The child ends while the parent logs its start, before its entry is added.
            cytelorStartUp.Log endChild = (message, args) =>
            {
                if (!message.StartsWith("Process created for shortlivedco with ID: ")) return;
                using (var child = Process.GetProcessById(int.Parse(message.Substring(message.LastIndexOf(' ') + 1))))
                {
                    child.Kill();
                    child.WaitForExit();
                }
                Thread.Sleep(1000);
            };
            cytelorStartUp.PostLog += endChild;
            try
            {
                cytelorStartUp.StartSpecificServer("shortlivedco");
                environment.WaitUntil(() => cytelorStartUp.GetConfigStatus("shortlivedco") == ConfigStatus.Faulted, "Faulted");
            }
            finally
            {
                cytelorStartUp.PostLog -= endChild;
                // A status left at StartingProcess would hold the fixture's StopAllServicesAndWait.
                cytelorStartUp.RemoveConfigStatus("shortlivedco");
            }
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
