using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Threading;
using AlneBex.Client.Azure;
using AlneBex.Client.Transport;
using AlneBex.ServiceModel.Transport;
using AutoMapper;
using CardPaymentApi;
using Common.Logging;
using Common.Logging.Simple;
using cytelor.ManagementContract;
using LinqLayer;
using Microsoft.Win32;
using Ninject;
using Portal2.Module.Ioc;
using PortalApi;
using ServiceRegistryHelper;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Portal2.Module.Tests
{
    /// <summary>
    /// Mono's registry moved to a folder of this run with one company folder pointing at the SQL Server
    /// stand-in (stubs/SqlServer/start.sh; port 14330 or STANDIN_PORT) and at the portal stand-in, the
    /// card-payment stand-in named by the company's APXURL and the registry's OldAPXUrl, the database as
    /// the program installs it, and a firm signed up on the portal with the portal and card payments on.
    /// </summary>
    public static class TestEnvironment
    {
        public const string MerchantID = "M-PORTAL-SYNC";
        public static readonly string Root = Path.Combine(Path.GetTempPath(), "Portal2ModuleTests", Guid.NewGuid().ToString("N"));
        public static readonly PortalServer Portal = new PortalServer(FreePort());
        public static readonly CardPaymentServer CardPayments = new CardPaymentServer(FreePort());
        /// <summary>What the jobs told the desktop clients, in every kernel of the run.</summary>
        public static readonly DesktopClients Desktop = new DesktopClients();

        static TestEnvironment()
        {
            var keyHandler = typeof(Registry).Assembly.GetType("Microsoft.Win32.KeyHandler");
            keyHandler?.GetField("user_store", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, Path.Combine(Root, "user"));
            keyHandler?.GetField("machine_store", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, Path.Combine(Root, "machine"));
            Portal.Start();
            CardPayments.Start();
            RegistryHelper.UpdateOrAddConfig(new SQLConfig
            {
                Display = "Portal2ModuleTests", Server = "127.0.0.1", Database = "PelriNorPro", User = "sa", Password = "secret",
                Instance = "TalsaLin," + (Environment.GetEnvironmentVariable("STANDIN_PORT") ?? "14330"), Endpoint = Portal.Address,
            });
            RegistrySettings.SetRegistryValue("Portal2Endpoint", Portal.Address);
            RegistrySettings.SetRegistryValue("OldAPXUrl", CardPayments.Address);
            // As the service does once its kernel is built (the kernel forces the connection string).
            NewKernel();
            Utility.SetupLogger();
            Utility.DisableUI = true;
            SilentDatabaseUpdate.DoUpdates();
            Directory.CreateDirectory(Path.Combine(Root, "dms"));
            Scalar("UPDATE tblMyCompanyInfo SET fldDocumentManageFoldersPath = @p0 WHERE fldCompanyID = 0", Path.Combine(Root, "dms") + Path.DirectorySeparatorChar);
            Scalar("UPDATE tblMyCompanyInfo2 SET DefaultTaxRegionID = ISNULL(DefaultTaxRegionID, 1), prodCode = ISNULL(prodCode, '40417') WHERE fldCompanyID = 0");

            MyCompany company = MyCompany.get_Cache(0);
            company.MyCompany2.Portal2SubDomain = "portalsync";
            Manager.Instance.CreateFirm(company);
            company.MyCompany2.Portal2Enabled = true;
            company.MyCompany2.Portal2AutoDownloadEnabled = true;
            company.MyCompany2.APXEnabled = true;
            company.MyCompany2.APXMerchantID = MerchantID;
            company.MyCompany2.APXURL = CardPayments.Address;
            company.Save();
        }

        public static Firm Firm => Portal.Firms.Single();

        /// <summary>The service's kernel with the portal module, the desktop clients' transport recorded.</summary>
        public static IKernel NewKernel()
        {
            var kernel = new StandardKernel(new AlneBex.Client.Composition.MainModule(), new AlneBex.DAL.Composition.MainModule(),
                new AlneBex.DMS.Composition.MainModule(), new Portal2.Bootstrapper.Portal2ServicesModule(), new Portal2Module());
            kernel.Bind<ILoggerFactoryAdapter>().ToConstant(new NoOpLoggerFactoryAdapter());
            kernel.Bind<IMapper>().ToConstant(new MapperConfiguration(config => config.AddProfile<Portal2.Mappings.CoreMappings>()).CreateMapper());
            kernel.Rebind<ITransportListener>().ToConstant(Desktop);
            return kernel;
        }

        /// <summary>The module started as the service starts it: its kernel, initialized.</summary>
        public static RunningModule Start() => new RunningModule();

        public sealed class RunningModule : IDisposable
        {
            public readonly IKernel Kernel = NewKernel();
            private readonly Portal2StartUpModule module;

            public RunningModule()
            {
                module = Kernel.Get<Portal2StartUpModule>();
                module.Initialize();
            }

            /// <summary>A desktop client's message to the service, as the transport hands it to the module's handler.</summary>
            public bool Send<T>(T message) => Kernel.Get<Portal2.Module.Transport.Portal2ModuleTransportMessageHandler>()
                .Handle(new TransportMessage<T> { Message = message, To = TransportClientType.Service }, Desktop);

            public void Dispose() => module.Uninitialize();
        }

        /// <summary>True once the condition holds, checked for up to the given time.</summary>
        public static bool WaitFor(Func<bool> condition, int seconds = 60)
        {
            for (var end = DateTime.Now.AddSeconds(seconds); DateTime.Now < end; Thread.Sleep(250))
            {
                if (condition())
                    return true;
            }
            return condition();
        }

        public static string Unique(string name) => name + Guid.NewGuid().ToString("N").Substring(0, 8);

        /// <summary>A contact of company 0 that is a client on the portal.</summary>
        public static (int contactID, int taxEntityID) NewClient(string payerID = null)
        {
            string name = Unique("Client ");
            Firm.TaxEntities.Add(new PortalServiceModel.ViewModels.UpdateTaxEntityDTO { ID = new Random().Next(100000, int.MaxValue), FileAs = name });
            int taxEntityID = Firm.TaxEntities.Last().ID;
            return (Insert("INSERT INTO tblContacts (fldCompanyName, fldCompanyID, fldCurrent, TaxEntityID, APXPayerID) VALUES (@p0, 0, 1, @p1, @p2)", name, taxEntityID, payerID), taxEntityID);
        }

        /// <summary>An invoice of the contact; uploaded with a PDF to the portal when asked, its portal ID returned.</summary>
        public static (int invoiceID, int portalID) NewInvoice(int contactID, bool onPortal, string payNowToken = null, string payNowLink = null)
        {
            int invoiceID = Insert("INSERT INTO tblInvoice (fldInvoiceContactID, fldInvoiceNumber, fldInvoiceDate, fldInvoiceAmount, fldPayNowToken, PayNowLink, fldPayNowIsPaid) VALUES (@p0, @p1, @p2, 250, @p3, @p4, 0)",
                contactID, new Random().Next(1000, 99999), DateTime.Today, payNowToken, payNowLink);
            if (!onPortal)
                return (invoiceID, 0);
            string file = Path.Combine(Root, Unique("invoice") + ".pdf");
            File.WriteAllText(file, "%PDF-1.4 invoice");
            using (var invoices = new InvoiceManager(contactID, invoiceID))
            using (var pdf = File.OpenRead(file))
                Assert.True(Manager.Instance.CreateInvoice(invoices.First(), pdf));
            return (invoiceID, Convert.ToInt32(Scalar("SELECT Portal2ID FROM tblInvoice WHERE fldInvoiceID = @p0", invoiceID)));
        }

        /// <summary>Runs one statement with @p0, @p1 ... and returns its first value (null for none or NULL).</summary>
        public static object Scalar(string sql, params object[] values)
        {
            using (var connection = new SqlConnection(Utility.GetSQLConnectionString(30)))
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

        private static int FreePort()
        {
            var free = new TcpListener(IPAddress.Loopback, 0);
            free.Start();
            int port = ((IPEndPoint)free.LocalEndpoint).Port;
            free.Stop();
            return port;
        }
    }

    /// <summary>The connected desktop clients, as the transport listener the jobs send to: what they were sent.</summary>
    public class DesktopClients : ITransportListener
    {
        private readonly List<TransportMessage> sent = new List<TransportMessage>();

        public IEnumerable<TransportMessage<T>> Sent<T>()
        {
            lock (sent)
                return sent.OfType<TransportMessage<T>>().ToList();
        }

        public void EnqueueMessage(TransportMessage message)
        {
            lock (sent)
                sent.Add(message);
        }

        public bool IsRunning => true;
        public event EventHandler<TransportMessageReceivedEventArgs> MessageReceived { add { } remove { } }
        public void Initialize(IAzureResources azureResources) { }
        public void Listen() { }
        public void Stop() { }
        public void Register(ITransportMessageHandler handler) { }
        public void Register(IEnumerable<ITransportMessageHandler> handlers) { }
    }
}
