using System;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Threading;
using AutoReminderEngine.Classes;
using Microsoft.Win32;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace AutoReminderEngine.Tests
{
    /// <summary>
    /// What the tests share: Mono's registry moved to a folder of this run with one company folder
    /// pointing at the SQL Server stand-in (stubs/SqlServer/start.sh; port 14330 or STANDIN_PORT), the
    /// database as the program installs it, the event log kept in files of this run, and a way to run
    /// one cycle of the engine.
    /// </summary>
    public static class ReminderEnvironment
    {
        public const string HubAddress = "http://127.0.0.1:8741/NotificationService";
        public const string Source = "PelriNor AutoReminder";
        public static readonly string Root = Path.Combine(Path.GetTempPath(), "ReminderTests", Guid.NewGuid().ToString("N"));
        public static readonly string Connection;
        private static readonly Random random = new Random();

        static ReminderEnvironment()
        {
            var keyHandler = typeof(Registry).Assembly.GetType("Microsoft.Win32.KeyHandler");
            keyHandler?.GetField("user_store", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, Path.Combine(Root, "user"));
            keyHandler?.GetField("machine_store", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, Path.Combine(Root, "machine"));
            using (var key = Registry.CurrentUser.CreateSubKey(@"Software\Dormetro\SecAttr\ReminderTests"))
            {
                key.SetValue("SQLServer", "127.0.0.1");
                key.SetValue("Instance", "TalsaLin," + (Environment.GetEnvironmentVariable("STANDIN_PORT") ?? "14330"));
                key.SetValue("Database", "PelriNorPro");
            }
            Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" + Path.Combine(Root, "events"));
            EventLog.CreateEventSource(Source, "Application");
            Connection = RegistryHelper.CreateSQLConfigFromRegistry("ReminderTests").SqlConnectionStringFromConfig().ConnectionString;
            LinqLayer.Utility.DisableUI = true;
            LinqLayer.Utility.ForceOverrideSQLConnectionString(Connection);
            LinqLayer.SilentDatabaseUpdate.DoUpdates();
            // The company's standard templates of the two APX types: their defaults are embedded HTML
            // files that LinqLayer does not ship, so EmailTemplateManager could not create them.
            foreach (var type in new[] { LinqLayer.TemplateTypes.BillingAPXEmailInvoice, LinqLayer.TemplateTypes.BillingAPXEmailRetainer })
                if (Convert.ToInt32(Scalar("SELECT COUNT(*) FROM tblEmailTemplates WHERE fldOfficeID = 0 AND fldTemplateType = 0 AND fldStandardTemplateID = @p0", (int)type)) == 0)
                    Scalar("INSERT INTO tblEmailTemplates (fldTemplateName, fldTemplateType, fldOfficeID, fldStandardTemplateID, fldEmailSubject, fldEmailBody, fldEmailClosing, EmailSubjectHTML, EmailBodyHTML, EmailClosingHTML) VALUES ('StandardTemplate', 0, 0, @p0, '', '', '', '', '', '')", (int)type);
        }

        /// <summary>An event type no other test's rows use.</summary>
        public static int NewEventType()
        {
            lock (random) return random.Next(100000, int.MaxValue);
        }

        /// <summary>Runs one statement with @p0, @p1 ... and returns its first value.</summary>
        public static object Scalar(string sql, params object[] values)
        {
            using (var connection = new SqlConnection(Connection))
            using (var command = new SqlCommand(sql, connection))
            {
                for (int i = 0; i < values.Length; i++)
                    command.Parameters.AddWithValue("@p" + i, values[i] ?? DBNull.Value);
                connection.Open();
                object value = command.ExecuteScalar();
                return value is DBNull ? null : value;
            }
        }

        public static int Insert(string sql, params object[] values)
        {
            return Convert.ToInt32(Scalar(sql + " SELECT CONVERT(int, SCOPE_IDENTITY())", values));
        }

        /// <summary>A contact of company 0 with its auto reminder settings.</summary>
        public static int AddContact(string first, string last, string email, string mobile, bool allowEmails, string textSetting)
        {
            int contactID = Insert("INSERT INTO tblContacts (fldCompanyID, fldFirstName, fldLastName, fldCompanyName, fldEmailAddress, fldMobilePhone) VALUES (0, @p0, @p1, @p2, @p3, @p4)",
                first, last, last + ", " + first, email, mobile);
            Insert("INSERT INTO ContactInformation (ContactID, fldAllowAutoreminderEmails, fldAutoreminderTextSetting) VALUES (@p0, @p1, @p2)", contactID, allowEmails, textSetting);
            return contactID;
        }

        /// <summary>An appointment on date at the time of day of begin (kept on 1899-12-30, as the program keeps it).</summary>
        public static int AddAppointment(int contactID, int eventType, DateTime date, DateTime begin, string name, bool cancelled = false)
        {
            DateTime time = new DateTime(1899, 12, 30).Add(begin.TimeOfDay);
            return Insert("INSERT INTO tblSchedule (fldScheduleContactID, fldScheduleTypeID, fldScheduleDate, fldScheduleBeginTime, fldScheduleEndTime, fldScheduleDurationHr, fldScheduleDurationMin, fldContactName, fldDisplayAs, fldScheduleCancelled) VALUES (@p0, @p1, @p2, @p3, @p4, 1, 0, @p5, @p6, @p7)",
                contactID, eventType, date.Date, time, time.AddHours(1), name, "Review meeting", cancelled);
        }

        /// <summary>An interval of company 0 for the event type: email 1 and the text at the given distances.</summary>
        public static int AddInterval(int eventType, string emailType, int emailAmount, bool textEnabled)
        {
            return Insert("INSERT INTO tblAutoReminderIntervals (fldCompanyID, fldEventTypeID, fldFirstEnabled, fldFirstAmount, fldFirstIntervalType, fldTextEnabled, fldTextAmount, fldTextIntervalType, fldTextTemplate, fldTextOptionID) VALUES (0, @p0, 1, @p1, @p2, @p3, @p1, @p2, @p4, 1)",
                eventType, emailAmount, emailType, textEnabled, "Appt Reminder: <<Date>> <<Time>> <<MyCompanyName>>");
        }

        /// <summary>
        /// Starts the engine as the service does, waits until it has worked through the accounts once
        /// (its "Ran Process" row in tblEmailLog), then stops it. The cycle's slot is the quarter hour
        /// it runs in: call this away from a quarter hour's end.
        /// </summary>
        /// <returns>The event log text the cycle wrote.</returns>
        public static string RunOneCycle()
        {
            var log = new EventLog("Application", ".", Source);
            int entries = log.Entries.Count;
            int before = ProcessRuns();
            var mre = new ManualResetEvent(false);
            var engine = new AutoEngine(TimeSpan.FromMinutes(1), DateTime.Now, mre) { MyLog = log };
            var worker = new Thread(engine.Start);
            worker.Start();
            DateTime until = DateTime.Now.AddSeconds(120);
            while (ProcessRuns() == before && DateTime.Now < until)
                Thread.Sleep(200);
            engine.StopSignal = true;
            mre.Set();
            worker.Join();
            string written = "";
            for (int i = entries; i < log.Entries.Count; i++)
                written += log.Entries[i].EntryType + ": " + log.Entries[i].Message + "\n";
            Assert.True(ProcessRuns() > before, "no cycle finished: " + written);
            return written;
        }

        /// <summary>Waits while the clock is in the last minute of a quarter hour.</summary>
        public static DateTime QuarterHourSlot()
        {
            while (DateTime.Now.Minute % 15 == 14)
                Thread.Sleep(1000);
            return new AutoEngine(TimeSpan.Zero, DateTime.Now, null).RoundDownCurrentTime();
        }

        private static int ProcessRuns()
        {
            return Convert.ToInt32(Scalar("SELECT COUNT(*) FROM tblEmailLog WHERE fldScheduleID = -1 AND fldEmailData LIKE 'Ran Process for %'"));
        }
    }
}
