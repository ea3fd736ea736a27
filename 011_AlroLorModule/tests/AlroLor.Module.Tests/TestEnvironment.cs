using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Resources;
using System.Text.RegularExpressions;
using System.Threading;
using AutoMapper;
using Common.Logging;
using Common.Logging.Simple;
using cytelor.ManagementContract;
using ExchangeMailbox;
using Microsoft.Exchange.WebServices.Data;
using Microsoft.Win32;
using Newtonsoft.Json.Linq;
using Ninject;
using ServiceRegistryHelper;
using AlneBex.Jobs;
using AlneBex.ServiceModel.Transport;
using AlneBex.Client.Transport;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace AlroLor.Module.Tests
{
    /// <summary>
    /// What the tests share: Mono's registry moved to a folder of this run, one company pointing at
    /// the SQL Server stand-in (stubs/SqlServer/start.sh; port 14330 or STANDIN_PORT) with
    /// LinqLayer's tables, the mailbox stand-in on a free port (Autodiscover set to it), and the
    /// kernel the service builds from the client, data, document and Exchange modules with its one
    /// mapper of the modules' profiles. Jobs the kernel hands out are kept to be looked at.
    /// </summary>
    public static class TestEnvironment
    {
        public const string Company = "ExchangeTests";
        public const string Password = "s3cret";
        public static readonly string Root = Path.Combine(Path.GetTempPath(), "ExchangeTests", Guid.NewGuid().ToString("N"));
        public static readonly IKernel Kernel;
        public static readonly MailboxServer Mailbox;
        public static readonly List<Job> QueuedJobs = new List<Job>();
        public static readonly int CompanyID = new Random().Next(1000, 1000000);

        static TestEnvironment()
        {
            var keyHandler = typeof(Registry).Assembly.GetType("Microsoft.Win32.KeyHandler");
            keyHandler?.GetField("user_store", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, Path.Combine(Root, "user"));
            keyHandler?.GetField("machine_store", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, Path.Combine(Root, "machine"));
            RegistryHelper.UpdateOrAddConfig(new SQLConfig
            {
                Display = Company, Server = "127.0.0.1", Database = "PelriNorPro", User = "sa", Password = "secret",
                Instance = "TalsaLin," + (Environment.GetEnvironmentVariable("STANDIN_PORT") ?? "14330"),
            });

            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            var port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            Mailbox = new MailboxServer($"http://127.0.0.1:{port}/", JObject.Parse(@"{ ""Mailboxes"": [] }"));
            Mailbox.Start();
            Environment.SetEnvironmentVariable(ExchangeService.AutodiscoverSetting, Mailbox.AutodiscoverUrl);

            Kernel = new StandardKernel(new AlneBex.Client.Composition.MainModule(), new AlneBex.DAL.Composition.MainModule(),
                new AlneBex.DMS.Composition.MainModule(), new AlroLorModule());
            Kernel.Bind<ILoggerFactoryAdapter>().ToConstant(new NoOpLoggerFactoryAdapter());
            Kernel.Bind<IMapper>().ToConstant(new MapperConfiguration(config => config.AddMaps(typeof(AlroLorModule).Assembly)).CreateMapper());
            Kernel.Rebind<IJob>().ToMethod(ctx =>
            {
                var job = new Job();
                lock (QueuedJobs)
                {
                    QueuedJobs.Add(job);
                }
                return job;
            });
            EnsureSchema();
            if (Scalar("SELECT COUNT(*) FROM tblMyCompanyInfo WHERE fldCompanyID = 0").Equals(0))
                Insert("INSERT INTO tblMyCompanyInfo (fldCompanyID, fldCompanyName) VALUES (0, @p0)", "Exchange Tests Company");
            if (Scalar("SELECT COUNT(*) FROM tblMyCompanyInfo2 WHERE fldCompanyID = 0").Equals(0))
                Insert("INSERT INTO tblMyCompanyInfo2 (fldCompanyID, ExchangeTokenCache) VALUES (0, @p0)", new byte[0]);
            EventTypeID = Insert("INSERT INTO valTblScheduleColor (fldScheduleColorDescription, fldCurrent) VALUES (@p0, 1)", "Appointment");
        }

        public static readonly int EventTypeID;

        public static T Get<T>() => Kernel.Get<T>();

        /// <summary>A mailbox of its own for one test: its address and a service signed in to it.</summary>
        public static ExchangeService NewMailbox(out string email)
        {
            email = "user" + Guid.NewGuid().ToString("N").Substring(0, 8) + "@mail.test";
            Mailbox.AddMailbox(JObject.FromObject(new
            {
                Email = email, UserName = email.Split('@')[0], Password, Domain = "CORP",
                Folders = new[] { new { DisplayName = "Clients", FolderClass = "IPF.Contact", Parent = "Contacts" } },
            }));
            return new ExchangeService { Url = new Uri(Mailbox.EwsUrl), Credentials = new WebCredentials(email, Password) };
        }

        /// <summary>
        /// An employee of the test company signing in to the mailbox with the given login; not current, so a
        /// service started on the shared test database starts no jobs for it.
        /// </summary>
        public static int NewEmployee(string login, string password, string serverURL, string contactSettings = null, string calendarSettings = null)
        {
            return Insert(@"INSERT INTO tblEmployees (fldFirstName, fldLastName, fldCompanyID, fldCurrent, fldScheduleTypeID, fldExchangeUserLogin, fldExchangeUserPassword,
                fldExchangeServerURL, fldExchangeContactSettings, fldExchangeCalendarSettings) VALUES (@p0, @p1, @p2, 0, @p8, @p3, @p4, @p5, @p6, @p7)",
                "Ann", "Tester", CompanyID, login, LinqLayer.ExtensionMethods.Encrypt(password), serverURL, contactSettings, calendarSettings, EventTypeID);
        }

        public static int NewContact(string company, string first, string last, string email)
        {
            return Insert("INSERT INTO tblContacts (fldCompanyName, fldFirstName, fldLastName, fldEmailAddress, fldWorkPhone, fldCompanyID, fldCurrent) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, 1)",
                company, first, last, email, "5551234", CompanyID);
        }

        /// <summary>Hands the message to the service's transport handler and returns the first reply of type T.</summary>
        public static T Ask<T>(object message) where T : class
        {
            var queue = new ReplyQueue();
            var wrapped = (TransportMessage)Activator.CreateInstance(typeof(TransportMessage<>).MakeGenericType(message.GetType()));
            wrapped.GetType().GetProperty("Message").SetValue(wrapped, message);
            Assert.True(Get<Transport.OMXTransportMessageHandler>().Handle(wrapped, queue));
            WaitFor(() => queue.Replies.Any());
            return (queue.Replies.First() as TransportMessage<T>)?.Message;
        }

        public static void Tell(object message)
        {
            var wrapped = (TransportMessage)Activator.CreateInstance(typeof(TransportMessage<>).MakeGenericType(message.GetType()));
            wrapped.GetType().GetProperty("Message").SetValue(wrapped, message);
            Assert.True(Get<Transport.OMXTransportMessageHandler>().Handle(wrapped, new ReplyQueue()));
        }

        public static void WaitFor(Func<bool> condition, int seconds = 60)
        {
            var until = DateTime.Now.AddSeconds(seconds);
            while (!condition())
            {
                Assert.True(DateTime.Now < until, "timed out");
                Thread.Sleep(200);
            }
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

        public static int Insert(string sql, params object[] values)
        {
            return Convert.ToInt32(Scalar(sql + " SELECT CONVERT(int, SCOPE_IDENTITY())", values));
        }

        /// <summary>Creates the tables of LinqLayer's schema script that the database lacks.</summary>
        private static void EnsureSchema()
        {
            var script = new ResourceManager("LinqLayer.Resources", typeof(LinqLayer.Utility).Assembly).GetString("Tables");
            using (var connection = new SqlConnection(LinqLayer.Utility.GetSQLConnectionString(30)))
            {
                connection.Open();
                foreach (var batch in Regex.Split(script, @"^\s*GO\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase))
                {
                    if (batch.Trim().Length == 0 || !batch.Contains("CREATE TABLE"))
                        continue;
                    try
                    {
                        new SqlCommand(batch, connection).ExecuteNonQuery();
                    }
                    catch (SqlException e) when (e.Number == 2714)
                    {
                    }
                }
            }
        }

        private class ReplyQueue : ITransportQueue
        {
            public readonly List<TransportMessage> Replies = new List<TransportMessage>();

            public void EnqueueMessage(TransportMessage message)
            {
                lock (Replies)
                {
                    Replies.Add(message);
                }
            }
        }
    }
}
