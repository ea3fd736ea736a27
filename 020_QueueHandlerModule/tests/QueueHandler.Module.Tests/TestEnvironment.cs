using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Reflection;
using System.Threading;
using AlneBex.Client.Queue;
using Common.Logging;
using Common.Logging.Simple;
using cytelor.ManagementContract;
using LinqLayer;
using Microsoft.ServiceBus.Messaging;
using Microsoft.Win32;
using Newtonsoft.Json;
using Ninject;
using QueueHandler.Module.Classes;
using QueueHandler.Module.Ioc;
using QueueHandlers.Module.Handlers;
using ServiceRegistryHelper;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace QueueHandler.Module.Tests
{
    /// <summary>
    /// Mono's registry moved to a folder of this run, one company folder pointing at the SQL Server
    /// stand-in (stubs/SqlServer/start.sh; port 14330 or STANDIN_PORT), company 0's document store in
    /// a folder of this run, the kernel the service builds with the queue module, and the database as
    /// the program installs it.
    /// </summary>
    public static class TestEnvironment
    {
        public static readonly string Root = Path.Combine(Path.GetTempPath(), "QueueTests", Guid.NewGuid().ToString("N"));
        public static readonly IKernel Kernel;

        static TestEnvironment()
        {
            var keyHandler = typeof(Registry).Assembly.GetType("Microsoft.Win32.KeyHandler");
            keyHandler?.GetField("user_store", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, Path.Combine(Root, "user"));
            keyHandler?.GetField("machine_store", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, Path.Combine(Root, "machine"));
            RegistryHelper.UpdateOrAddConfig(new SQLConfig
            {
                Display = "QueueTests", Server = "127.0.0.1", Database = "PelriNorPro", User = "sa", Password = "secret",
                Instance = "TalsaLin," + (Environment.GetEnvironmentVariable("STANDIN_PORT") ?? "14330"),
            });
            Kernel = NewKernel();
            // As the service does once its kernel is built.
            LinqLayer.Utility.SetupLogger();
            LinqLayer.Utility.DisableUI = true;
            SilentDatabaseUpdate.DoUpdates();
            // Where the jobs file documents; saving a contact reads the company's default tax region.
            Directory.CreateDirectory(Path.Combine(Root, "dms"));
            Scalar("UPDATE tblMyCompanyInfo SET fldDocumentManageFoldersPath = @p0 WHERE fldCompanyID = 0", Path.Combine(Root, "dms"));
            Scalar("UPDATE tblMyCompanyInfo2 SET DefaultTaxRegionID = 1 WHERE fldCompanyID = 0");
        }

        /// <summary>The service's kernel: the client, data and document modules with the queue module.</summary>
        public static IKernel NewKernel()
        {
            var kernel = new StandardKernel(new AlneBex.Client.Composition.MainModule(), new AlneBex.DAL.Composition.MainModule(),
                new AlneBex.DMS.Composition.MainModule(), new QueueHandlersModule());
            kernel.Bind<ILoggerFactoryAdapter>().ToConstant(new NoOpLoggerFactoryAdapter());
            return kernel;
        }

        public static T Get<T>() => Kernel.Get<T>();

        public static string Unique(string name) => name + Guid.NewGuid().ToString("N").Substring(0, 6);

        /// <summary>A job request as it comes off the cloud queue, handed to the module's handler.</summary>
        public static bool Send(IKernel kernel, string jobType, Dictionary<string, string> parameters, string label = "/job_request/")
        {
            var body = JsonConvert.SerializeObject(new QueueJobMessageRequest { JobType = jobType, parameters = parameters });
            return kernel.Get<JobRequestQueueHandler>().Handle(new BrokeredWrapper(new BrokeredMessage(body) { Label = label }));
        }

        /// <summary>The company's jobs queue file (%TEMP%/PelriNor/&lt;company&gt;/&lt;company&gt;-JobsQueueFile.json).</summary>
        public static string QueueFile()
        {
            var company = (string)Scalar("SELECT fldCompanyName FROM tblMyCompanyInfo WHERE fldCompanyID = 0");
            foreach (var c in Path.GetInvalidFileNameChars())
                company = company.Replace(c, '_');
            return Path.Combine(Path.GetTempPath(), "PelriNor", company, company + "-JobsQueueFile.json");
        }

        /// <summary>True once the condition holds, checked for up to the given time.</summary>
        public static bool WaitFor(Func<bool> condition, int seconds = 30)
        {
            for (var end = DateTime.Now.AddSeconds(seconds); DateTime.Now < end; Thread.Sleep(250))
            {
                if (condition())
                    return true;
            }
            return condition();
        }

        /// <summary>Runs one statement with @p0, @p1 ... and returns its first value.</summary>
        public static object Scalar(string sql, params object[] values)
        {
            using (var connection = new SqlConnection(LinqLayer.Utility.GetSQLConnectionString(30)))
            using (var command = new SqlCommand(sql, connection))
            {
                for (int i = 0; i < values.Length; i++)
                    command.Parameters.AddWithValue("@p" + i, values[i] ?? DBNull.Value);
                connection.Open();
                var value = command.ExecuteScalar();
                return value is DBNull ? null : value;
            }
        }

        /// <summary>Inserts one row and returns its identity.</summary>
        public static int Insert(string sql, params object[] values)
        {
            return Convert.ToInt32(Scalar(sql + " SELECT CONVERT(int, SCOPE_IDENTITY())", values));
        }

        /// <summary>A client of the given office (company) known to the portal by a tax entity ID of its own.</summary>
        public static (int contactID, int taxEntityID) NewContact(string name, int officeID = 0)
        {
            int taxEntityID = new Random().Next(100000, int.MaxValue);
            return (Insert("INSERT INTO tblContacts (fldCompanyName, fldCompanyID, TaxEntityID) VALUES (@p0, @p2, @p1)", name, taxEntityID, officeID), taxEntityID);
        }
    }
}
