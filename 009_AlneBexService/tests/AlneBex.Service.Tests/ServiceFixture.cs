using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.ServiceProcess;
using System.Threading;
using AlneBex.Service;
using CloudSignIn;
using Common.Logging;
using Common.Logging.Simple;
using cytelor.ManagementContract;
using Microsoft.Win32;
using ServiceRegistryHelper;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace AlneBex.Service.Tests
{
    /// <summary>
    /// What the service needs on this machine: Mono's registry moved to a folder of this run, a
    /// company folder pointing at the SQL Server stand-in (stubs/SqlServer/start.sh; port 14330 or
    /// STANDIN_PORT) with the database installed and its prodCode set, the sign-in stand-in on free
    /// ports (SignInEndpoint), and the service's log captured.
    /// </summary>
    public class ServiceFixture : IDisposable
    {
        public const string ThisMachine = "127.0.0.1";
        private const string SettingsKey = @"Software\Dormetro\SecAttr";
        private readonly string root = Path.Combine(Path.GetTempPath(), "AlneBexServiceTests", Guid.NewGuid().ToString("N"));
        private SignInServer signIn;

        public ServiceFixture()
        {
            var keyHandler = typeof(Registry).Assembly.GetType("Microsoft.Win32.KeyHandler");
            keyHandler?.GetField("user_store", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, Path.Combine(root, "user"));
            keyHandler?.GetField("machine_store", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, Path.Combine(root, "machine"));
            var sql = new SQLConfig
            {
                Display = "ServiceTests", Server = ThisMachine, Database = "PelriNorPro", User = "sa", Password = "stand-in",
                Instance = "TalsaLin," + (Environment.GetEnvironmentVariable("STANDIN_PORT") ?? "14330"),
            };
            RegistryHelper.UpdateOrAddConfig(sql);

            LinqLayer.Utility.ForceOverrideSQLConnectionString(sql.SqlConnectionStringFromConfig().ToString());
            LinqLayer.SilentDatabaseUpdate.DoUpdates();
            // The account number the other test assemblies sharing this database use (017, 018 read it as a number).
            Scalar("UPDATE tblMyCompanyInfo2 SET prodCode = @p0 WHERE fldCompanyID = 0 AND prodCode IS NULL", "40417");
            CompanyId = (string)Scalar("SELECT prodCode FROM tblMyCompanyInfo2 WHERE fldCompanyID = 0");

            RelayNamespace = $"{ThisMachine}:{FreePortPair()}";
            SignInEndpoint = $"http://{ThisMachine}:{FreePortPair()}/";
            SetSetting("SignInEndpoint", SignInEndpoint);
            StartSignIn();
            LogManager.Adapter = Log;
        }

        public string CompanyId { get; }

        public string RelayNamespace { get; }

        public string SignInEndpoint { get; }

        public CapturingLoggerFactoryAdapter Log { get; } = new CapturingLoggerFactoryAdapter();

        public void StartSignIn()
        {
            signIn = new SignInServer(SignInEndpoint, RelayNamespace);
            signIn.Start();
        }

        public void StopSignIn()
        {
            signIn.Dispose();
        }

        public void SetSetting(string name, string value)
        {
            using (var key = Registry.CurrentUser.CreateSubKey(SettingsKey))
            {
                key.SetValue(name, value);
            }
        }

        /// <summary>Starts a service as the service host does (OnStart).</summary>
        public AlneBexService StartService()
        {
            var service = new AlneBexService();
            typeof(ServiceBase).GetMethod("OnStart", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(service, new object[] { new string[0] });
            return service;
        }

        /// <summary>Waits for a log event that fits, logged after the first <paramref name="skip"/> events.</summary>
        public CapturingLoggerEvent WaitForLog(Func<CapturingLoggerEvent, bool> fits, int skip = 0, int seconds = 30)
        {
            var until = DateTime.UtcNow.AddSeconds(seconds);
            while (true)
            {
                var found = Events().Skip(skip).FirstOrDefault(fits);
                if (found != null || DateTime.UtcNow > until)
                {
                    return found;
                }
                Thread.Sleep(100);
            }
        }

        public int EventCount => Events().Count;

        /// <summary>Runs one statement with @p0, @p1 ... on the company's database and returns its first value.</summary>
        public object Scalar(string sql, params object[] values)
        {
            using (var connection = new SqlConnection(LinqLayer.Utility.GetSQLConnectionString(30)))
            using (var command = new SqlCommand(sql, connection))
            {
                for (var i = 0; i < values.Length; i++)
                {
                    command.Parameters.AddWithValue("@p" + i, values[i]);
                }
                connection.Open();
                var value = command.ExecuteScalar();
                return value is DBNull ? null : value;
            }
        }

        private List<CapturingLoggerEvent> Events()
        {
            lock (Log.LoggerEvents)
            {
                return Log.LoggerEvents.ToList();
            }
        }

        public void Dispose()
        {
            signIn.Dispose();
            LinqLayer.Utility.ForceOverrideSQLConnectionString(null);
            Directory.Delete(root, true);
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

    [CollectionDefinition("Service")]
    public class ServiceCollection : ICollectionFixture<ServiceFixture>
    {
    }
}
