using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using AlneBex.Client.Authentication;
using AlneBex.Client.Azure;
using AlneBex.Client.Composition;
using AlneBex.Client.Configuration;
using CloudSignIn;
using Common.Logging;
using Common.Logging.Simple;
using Microsoft.Win32;
using Ninject;
using Xunit;

namespace AlneBex.Client.Tests
{
    /// <summary>
    /// The sign-in stand-in on a free port of this machine, the SignInEndpoint setting pointing at
    /// it, and a company of its own (so its queue folder is its own).
    /// </summary>
    public class CloudFixture : IDisposable
    {
        /// <summary>The address the settings point at: this machine.</summary>
        public const string ThisMachine = "127.0.0.1";
        private const string SettingsKey = @"Software\Dormetro\SecAttr";

        private readonly SignInServer server;
        private readonly object previousEndpoint;

        public CloudFixture()
        {
            RelayNamespace = $"{ThisMachine}:{FreePortPair()}";
            var endpoint = $"http://{ThisMachine}:{FreePortPair()}/";
            server = new SignInServer(endpoint, RelayNamespace);
            server.Start();
            using (var key = Registry.CurrentUser.CreateSubKey(SettingsKey))
            {
                previousEndpoint = key.GetValue("SignInEndpoint");
                key.SetValue("SignInEndpoint", endpoint);
            }
        }

        public string RelayNamespace { get; }

        public ICompanyConfiguration Company { get; } = new CompanyConfiguration { CId = Guid.NewGuid().ToString("N"), CompanyName = "Test Company" };

        /// <summary>The client's bindings as the service loads them, with a logger.</summary>
        public IKernel CreateKernel()
        {
            var kernel = new StandardKernel(new MainModule());
            kernel.Bind<ILoggerFactoryAdapter>().ToConstant(new NoOpLoggerFactoryAdapter());
            return kernel;
        }

        /// <summary>Resources for the company, signed in through the cache, as the service gets them.</summary>
        public IAzureResources Resources(IKernel kernel)
        {
            var resources = kernel.Get<IAzureResources>();
            resources.Initialize(kernel.Get<IAuthenticationCache>().GetClientAsync(Company).Result);
            return resources;
        }

        public void Dispose()
        {
            server.Dispose();
            using (var key = Registry.CurrentUser.CreateSubKey(SettingsKey))
            {
                if (previousEndpoint == null)
                {
                    key.DeleteValue("SignInEndpoint", false);
                }
                else
                {
                    key.SetValue("SignInEndpoint", previousEndpoint);
                }
            }
            var queues = Path.Combine(Path.GetTempPath(), "ServiceBus", "alnebex-" + Company.CId);
            if (Directory.Exists(queues))
            {
                Directory.Delete(queues, true);
            }
        }

        /// <summary>A free port whose next port is free too (the relay serves sb one port up).</summary>
        private static int FreePortPair()
        {
            while (true)
            {
                var first = new TcpListener(IPAddress.Parse(ThisMachine), 0);
                first.Start();
                var port = ((IPEndPoint)first.LocalEndpoint).Port;
                try
                {
                    var second = new TcpListener(IPAddress.Parse(ThisMachine), port + 1);
                    second.Start();
                    second.Stop();
                    return port;
                }
                catch (SocketException)
                {
                }
                finally
                {
                    first.Stop();
                }
            }
        }
    }

    [CollectionDefinition("Cloud")]
    public class CloudCollection : ICollectionFixture<CloudFixture>
    {
    }
}
