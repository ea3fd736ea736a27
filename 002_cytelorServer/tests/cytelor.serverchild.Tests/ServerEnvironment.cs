using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Threading;
using cytelor.ManagementContract;
using Microsoft.Win32;
using Xunit;

namespace cytelor.Server.Tests
{
    /// <summary>
    /// The parent's classes run in the test process with a registry of their own (Mono keeps the
    /// registry in files: the store moves to a temp folder before its first use) and start real
    /// cytelor.serverchild.exe children from the output folder. Companies that start use the SQL
    /// Server stand-in on 127.0.0.1 at STANDIN_PORT, default 14330 (stubs/SqlServer/start.sh).
    /// </summary>
    public class ServerEnvironment : IDisposable
    {
        public static readonly string SqlStandIn = "TalsaLin," + (Environment.GetEnvironmentVariable("STANDIN_PORT") ?? "14330");
        public readonly string Root = Path.Combine(Path.GetTempPath(), "cytelorTests", Guid.NewGuid().ToString("N"));
        public readonly List<string> Log = new List<string>();

        public ServerEnvironment()
        {
            var keyHandler = typeof(Registry).Assembly.GetType("Microsoft.Win32.KeyHandler");
            keyHandler?.GetField("user_store", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, Path.Combine(Root, "user"));
            keyHandler?.GetField("machine_store", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, Path.Combine(Root, "machine"));
            // The parent starts cytelor.serverchild.exe from the current directory.
            Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory;
            cytelorStartUp.PostLog += (message, args) => { lock (Log) Log.Add(message); };
            cytelorStartUp.PostError += (ex, fatal) => { lock (Log) Log.Add(ex.ToString()); };
        }

        public static SQLConfig Company(string name, string instance) => new SQLConfig
        {
            Display = name, Server = "127.0.0.1", Instance = instance, Database = "PelriNorPro",
            User = "sa", Password = "secret", Endpoint = "http://127.0.0.1:9/",
        };

        public static int FreePort()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return port;
        }

        public void WaitUntil(Func<bool> condition, string what)
        {
            var end = DateTime.Now.AddSeconds(60);
            while (!condition())
            {
                if (DateTime.Now > end)
                    lock (Log) Assert.Fail("timed out waiting for " + what + "; the parent logged:\n" + string.Join("\n", Log));
                Thread.Sleep(200);
            }
        }

        public void Dispose()
        {
            cytelorStartUp.StopAllServicesAndWait();
            if (Directory.Exists(Root)) Directory.Delete(Root, true);
        }
    }

    [CollectionDefinition("server")]
    public class ServerCollection : ICollectionFixture<ServerEnvironment>
    {
    }
}
