using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using LicenseServer;
using Microsoft.Win32;
using Xunit;

namespace PrireRia.Tests
{
    /// <summary>
    /// The company settings pointing at this machine: the SQL Server stand-in (port from STANDIN_PORT,
    /// default 14330) holding LinqLayer's schema, and the licence/update/error-report stand-in on a free
    /// port. Event log entries are files in a folder of the fixture's own.
    /// </summary>
    public class ServiceFixture : IDisposable
    {
        private const string SettingsKey = @"Software\Dormetro\SecAttr";
        private readonly Dictionary<string, object> previous = new Dictionary<string, object>();
        private readonly string folder = Path.Combine(Path.GetTempPath(), "prireria-tests-" + Guid.NewGuid().ToString("N"));
        private readonly StringWriter vendorLog = new StringWriter();

        public ServiceFixture()
        {
            Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" + Path.Combine(folder, "events"));
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            var vendor = string.Format("http://127.0.0.1:{0}/", ((IPEndPoint)listener.LocalEndpoint).Port);
            listener.Stop();
            Vendor = new VendorServer(vendor, Path.Combine(folder, "vendor"), TextWriter.Synchronized(vendorLog));
            Vendor.Start();

            Set("SQLServer", "127.0.0.1");
            Set("Instance", "TalsaLin," + (Environment.GetEnvironmentVariable("STANDIN_PORT") ?? "14330"));
            Set("Database", "PelriNorPro");
            Set("SQLUser", "sa");
            Set("SQLPass", "stand-in");
            Set("RegistrationEndpoint", vendor + "advRegSvc.asmx");
            Set("LicenseEndpoint", vendor + "License.asmx");
            Set("MessageProxyEndpoint", vendor + "UpdateService/MessageProxy.asmx");
            Set("UpdateEndpoint", vendor + "UpdateService/UpdateInfoAsp.asmx");
            LinqLayer.SilentDatabaseUpdate.DoUpdates();
        }

        public VendorServer Vendor { get; }

        /// <summary>What the licence/update/error-report stand-in was asked so far.</summary>
        public string VendorLog
        {
            get { return vendorLog.ToString(); }
        }

        /// <summary>The text of every event log entry written so far.</summary>
        public string EventLog
        {
            get
            {
                var entries = Path.Combine(folder, "events");
                return Directory.Exists(entries)
                    ? string.Join("\n", Directory.GetFiles(entries, "*.log", SearchOption.AllDirectories).Select(File.ReadAllText))
                    : "";
            }
        }

        /// <summary>Names the company and gives it DemandForce credentials and sync settings.</summary>
        public void SetCompany(string name, SyncSettings settings)
        {
            Run("UPDATE tblMyCompanyInfo SET fldCompanyName = @name WHERE fldCompanyID = 0", "@name", name);
            Run("UPDATE tblMyCompanyInfo2 SET DemandForceSettings = @settings, DemandForceUserName = 'df-user', " +
                "DemandForcePassword = 'df-password', DemandForceAPIKey = 'df-key', DemandForceSyncNow = 0, " +
                "DemandForceSyncEnabled = 0 WHERE fldCompanyID = 0", "@settings", settings.ToString());
        }

        /// <summary>Runs one statement with name/value parameters and answers the first column of its first row.</summary>
        public object Run(string sql, params object[] parameters)
        {
            using (var connection = new SqlConnection(Storage.GetSqlConnectionString()))
            using (var command = new SqlCommand(sql, connection))
            {
                for (int i = 0; i < parameters.Length; i += 2)
                    command.Parameters.AddWithValue((string)parameters[i], parameters[i + 1] ?? DBNull.Value);
                connection.Open();
                return command.ExecuteScalar();
            }
        }

        public static object Call(object target, string method, params object[] args)
        {
            var type = target as Type ?? target.GetType();
            var flags = BindingFlags.NonPublic | BindingFlags.Public | (target is Type ? BindingFlags.Static : BindingFlags.Instance);
            try
            {
                return type.GetMethod(method, flags).Invoke(target is Type ? null : target, args);
            }
            catch (TargetInvocationException e)
            {
                throw e.InnerException;
            }
        }

        public void Dispose()
        {
            Vendor.Dispose();
            using (var key = Registry.CurrentUser.CreateSubKey(SettingsKey))
            {
                foreach (var value in previous)
                {
                    if (value.Value == null)
                        key.DeleteValue(value.Key, false);
                    else
                        key.SetValue(value.Key, value.Value);
                }
            }
            if (Directory.Exists(folder))
                Directory.Delete(folder, true);
        }

        private void Set(string name, string value)
        {
            using (var key = Registry.CurrentUser.CreateSubKey(SettingsKey))
            {
                previous[name] = key.GetValue(name);
                key.SetValue(name, value);
            }
        }
    }

    [CollectionDefinition("Service")]
    public class ServiceCollection : ICollectionFixture<ServiceFixture>
    {
    }
}
