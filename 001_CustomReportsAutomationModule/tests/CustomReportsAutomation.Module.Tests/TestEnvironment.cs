using System;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Xml.Serialization;
using Common.Logging;
using Common.Logging.Simple;
using cytelor.ManagementContract;
using LinqLayer;
using Microsoft.Win32;
using Ninject;
using ServiceRegistryHelper;
using SmtpServer;
using UglyToad.PdfPig;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace CustomReportsAutomation.Module.Tests
{
    /// <summary>
    /// Mono's registry moved to a folder of this run, one company folder pointing at the SQL Server
    /// stand-in (stubs/SqlServer/start.sh; port 14330 or STANDIN_PORT), the mail settings pointing at
    /// the SMTP stand-in (in-process, free port), the kernel the service builds with the report
    /// module, and the database as the program installs it.
    /// </summary>
    public static class TestEnvironment
    {
        public static readonly string Root = Path.Combine(Path.GetTempPath(), "ReportsTests", Guid.NewGuid().ToString("N"));
        public static readonly IKernel Kernel;
        public static readonly MailServer Mail;

        static TestEnvironment()
        {
            var keyHandler = typeof(Registry).Assembly.GetType("Microsoft.Win32.KeyHandler");
            keyHandler?.GetField("user_store", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, Path.Combine(Root, "user"));
            keyHandler?.GetField("machine_store", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, Path.Combine(Root, "machine"));
            RegistryHelper.UpdateOrAddConfig(new SQLConfig
            {
                Display = "ReportsTests", Server = "127.0.0.1", Database = "PelriNorPro", User = "sa", Password = "secret",
                Instance = "TalsaLin," + (Environment.GetEnvironmentVariable("STANDIN_PORT") ?? "14330"),
            });
            Mail = new MailServer(0, Path.Combine(Root, "mail"));
            Mail.Start();
            using (var settings = Registry.CurrentUser.CreateSubKey(@"Software\Dormetro\SecAttr"))
            {
                settings.SetValue("SmtpServer", "127.0.0.1");
                settings.SetValue("SmtpPort", Mail.Port.ToString());
                settings.SetValue("SmtpUser", "apikey");
                settings.SetValue("SmtpPassword", "test-key");
            }

            Kernel = new StandardKernel(new AlneBex.Client.Composition.MainModule(), new AlneBex.DAL.Composition.MainModule(), new ReportAutomationModule());
            Kernel.Bind<ILoggerFactoryAdapter>().ToConstant(new NoOpLoggerFactoryAdapter());
            // As the service does once its kernel is built.
            Utility.SetupLogger();
            Utility.DisableUI = true;
            SilentDatabaseUpdate.DoUpdates();
            // The firm's account number, which the mail service reads when it starts.
            Scalar("UPDATE tblMyCompanyInfo2 SET prodCode = '40417' WHERE fldCompanyID = 0 AND prodCode IS NULL");
        }

        public static T Get<T>() => Kernel.Get<T>();

        public static string Unique(string name) => name + Guid.NewGuid().ToString("N").Substring(0, 6);

        /// <summary>Saves a custom report as the desktop does: its filters as XML, its schedule apart.</summary>
        public static int NewReport(int reportID, ReportManager.Group group, bool enabled, CustomReports filters, CustomReportAutomationSettings schedule)
        {
            var xml = new StringWriter();
            new XmlSerializer(typeof(CustomReports)).Serialize(xml, filters);
            using (var manager = new CustomReportsManager())
            {
                var report = manager.AddNew();
                report.ReportsCustomTable.ReportType = (int)group;
                report.ReportsCustomTable.ReportID = reportID;
                report.AutomationEnabled = enabled;
                report.SerializedString = xml.ToString();
                report.AutomationSettings = schedule;
                manager.Save(report);
                return report.CustomReportID;
            }
        }

        /// <summary>The report's next delivery date as saved.</summary>
        public static DateTime SavedNextDeliveryDate(int customReportID)
        {
            using (var manager = new CustomReportsManager())
            {
                return manager.LoadQuery(db => db.ReportsCustoms.Where(x => x.CustomReportID == customReportID)).Single().NextDeliveryDate;
            }
        }

        /// <summary>The first message to this address, waiting up to the given time; null when none came.</summary>
        public static StoredMessage WaitForMail(string address, int seconds = 60)
        {
            for (var end = DateTime.Now.AddSeconds(seconds); DateTime.Now < end; Thread.Sleep(250))
            {
                var message = Mail.Messages.FirstOrDefault(x => x.To.Contains(address));
                if (message != null)
                {
                    return message;
                }
            }
            return null;
        }

        /// <summary>The text of a PDF file, its words joined by spaces.</summary>
        public static string PdfText(string path)
        {
            using (var document = PdfDocument.Open(path))
            {
                return string.Join(" ", document.GetPages().SelectMany(page => page.GetWords()).Select(word => word.Text));
            }
        }

        /// <summary>Runs one statement with @p0, @p1 ... and returns its first value.</summary>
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

        /// <summary>Inserts one row and returns its identity.</summary>
        public static int Insert(string sql, params object[] values)
        {
            return Convert.ToInt32(Scalar(sql + " SELECT CONVERT(int, SCOPE_IDENTITY())", values));
        }
    }
}
