using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using AlneBex.ServiceModel.Transport;
using AlneBex.ServiceModel.Transport.Report_Automation.ToService;
using Common.Logging;
using CustomReportsAutomation.Module.Jobs;
using CustomReportsAutomation.Module.Services;
using CustomReportsAutomation.Module.Transport;
using LinqLayer;
using Xunit;
using static CustomReportsAutomation.Module.Tests.TestEnvironment;

namespace CustomReportsAutomation.Module.Tests
{
    /// <summary>
    /// The module's jobs as the service runs them: started by its start-up module, told by the
    /// desktop's messages through its handler, against the SQL Server and SMTP stand-ins.
    /// </summary>
    public class ReportAutomationTests
    {
        private const int WIPSummary = 17, ARRealizationPartial = 4;

        /// <summary>A client with two hours of unbilled work at 150.00 today.</summary>
        private static int ClientWithWork(string name)
        {
            int clientID = Insert("INSERT INTO tblContacts (fldCompanyName, fldCompanyID, fldCurrent) VALUES (@p0, 0, 1)", name);
            Insert("INSERT INTO tblTimeCard (fldTimeCardContactID, fldTimeCardDate, fldTimeCardBillable, fldTimeCardBillableTime, fldTimeCardBillableRate, fldTimeCardInvoiceCodeID) VALUES (@p0, @p1, 1, 2, 150, 4)",
                   clientID, DateTime.Today);
            return clientID;
        }

        private static CustomReportAutomationSettings DailyAt(DateTime runTime, params string[] staffEmails)
        {
            return new CustomReportAutomationSettings
            {
                NextDeliveryDate = runTime.Date,
                DeliveryTime = new DateTime(1899, 12, 30).Add(runTime.TimeOfDay),
                DeliveryRecurrenceType = Utility.AutomationRecurType.Daily,
                DeliveryInterval = 1,
                ReportingPeriodPriorUnit = Utility.AutomationReportingPeriodUnit.Days,
                ReportingPeriodPriorValue = 7,
                SelectedStaffEmails = staffEmails.ToList(),
            };
        }

        private static void Send<T>(T message)
        {
            Assert.True(Get<ReportAutomationTransportMessageHandler>().Handle(new TransportMessage<T> { Message = message }, null));
        }

        [Fact]
        public void ReportDueNowIsMailedAndItsNextRunSaved()
        {
            var client = Unique("Wipco");
            var staff = Unique("partner") + "@firm.test";
            var runTime = DateTime.Now.AddMinutes(-1);
            int reportID = NewReport(WIPSummary, ReportManager.Group.WIP, true, new CustomReports { ContactIDs = { ClientWithWork(client) }, GroupByContact = true },
                                     DailyAt(runTime, staff));

            var service = Get<ReportAutomationStartUpModule>();
            service.Initialize();
            try
            {
                var mail = WaitForMail(staff);
                Assert.NotNull(mail);
                Assert.Equal("apikey", mail.Login);
                var report = mail.Attachments.Single();
                Assert.StartsWith("WIPReport_Summary_", report.Key);
                Assert.Contains("WIP Summary", PdfText(report.Value));
                Assert.Contains($"{client} 2.00 300.00 300.00", PdfText(report.Value));
                // Saved once the mail is out.
                for (var end = DateTime.Now.AddSeconds(30); SavedNextDeliveryDate(reportID) == runTime.Date && DateTime.Now < end; Thread.Sleep(250))
                {
                }
                Assert.Equal(runTime.Date.AddDays(1), SavedNextDeliveryDate(reportID));
            }
            finally
            {
                service.Uninitialize();
            }
        }

        [Fact]
        public void GenerateNowMessageMailsTheReport()
        {
            var client = Unique("Arco");
            var staff = Unique("billing") + "@firm.test";
            int clientID = Insert("INSERT INTO tblContacts (fldCompanyName, fldCompanyID, fldCurrent) VALUES (@p0, 0, 1)", client);
            int invoiceID = Insert("INSERT INTO tblInvoice (fldInvoiceContactID, fldInvoiceDate, fldInvoiceAmount, fldInvoiceNumber) VALUES (@p0, @p1, 400, 7001)", clientID, DateTime.Today.AddDays(-2));
            Insert("INSERT INTO tblPaymentInvoice (fldPIInvoiceID, fldPIAmount, fldPIDate) VALUES (@p0, 100, @p1)", invoiceID, DateTime.Today);
            // Not scheduled: the message alone runs it.
            int reportID = NewReport(ARRealizationPartial, ReportManager.Group.AR, false, new CustomReports { ContactIDs = { clientID } },
                                     DailyAt(DateTime.Now.AddDays(3), staff));

            Send(new GenerateReportNowMessage { CustomReportID = reportID });

            var mail = WaitForMail(staff);
            Assert.NotNull(mail);
            var text = PdfText(mail.Attachments.Single(x => x.Key.StartsWith("ARRealization_Partial_")).Value);
            Assert.Contains($"Invoice 7001 {DateTime.Today.AddDays(-2).ToShortDateString()} 400.00 100.00 300.00 25.0", text);
        }

        [Fact]
        public void ToggleOffCancelsTheJobAndToggleOnStartsIt()
        {
            var staff = Unique("manager") + "@firm.test";
            var service = Get<ReportAutomationStartUpModule>();
            // Due in six seconds, and still enabled in the database: only the message can stop it.
            int reportID = NewReport(WIPSummary, ReportManager.Group.WIP, true, new CustomReports { ContactIDs = { ClientWithWork(Unique("Toggleco")) } },
                                     DailyAt(DateTime.Now.AddSeconds(6), staff));
            service.Initialize();
            try
            {
                Send(new ToggleReportAutomationMessage { CustomReportID = reportID, CustomReportAutomationEnabled = false });
                Assert.Null(WaitForMail(staff, 10));

                Send(new ToggleReportAutomationMessage { CustomReportID = reportID, CustomReportAutomationEnabled = true });
                Assert.NotNull(WaitForMail(staff));
            }
            finally
            {
                service.Uninitialize();
            }
        }

        [Fact]
        public void CheckStartsTheJobOfAReportEnabledMeanwhile()
        {
            var staff = Unique("checked") + "@firm.test";
            int reportID = NewReport(WIPSummary, ReportManager.Group.WIP, false, new CustomReports { ContactIDs = { ClientWithWork(Unique("Checkco")) } },
                                     DailyAt(DateTime.Now.AddMinutes(-1), staff));
            var scheduler = Get<IReportAutomationJobScheduler>();
            scheduler.StartAllJobs();
            try
            {
                Scalar("UPDATE ReportsCustom SET AutomationEnabled = 1 WHERE CustomReportID = @p0", reportID);
                new CheckReportJobsJob(Get<ILoggerFactoryAdapter>(), Get<Func<AlneBex.Jobs.IJob>>(), Get<ICustomReportsService>(), scheduler).JobTask();

                Assert.NotNull(WaitForMail(staff));
            }
            finally
            {
                scheduler.StopAllJobs();
            }
        }

        [Fact]
        public void JobOfADeletedReportEnds()
        {
            int reportID = NewReport(WIPSummary, ReportManager.Group.WIP, true, new CustomReports(), DailyAt(DateTime.Now.AddMinutes(-1)));
            Scalar("DELETE FROM ReportsCustom WHERE CustomReportID = @p0", reportID);
            var job = new ReportAutomationJob(Get<ILoggerFactoryAdapter>(), Get<Func<AlneBex.Jobs.IJob>>(), Get<ICustomReportsService>(),
                                              Get<Modules.ICustomReportAutomationModule>(), Get<IEmailService>(), reportID, DateTime.Now.AddMinutes(-1));
            job.Start();

            for (var end = DateTime.Now.AddSeconds(30); job.HasJobStarted && DateTime.Now < end; Thread.Sleep(250))
            {
            }
            Assert.False(job.HasJobStarted);
        }

        [Fact]
        public void FailedReportSendsTheErrorMailWithTheModuleLog()
        {
            var staff = Unique("first") + "@firm.test";
            var log = Path.Combine(Path.GetTempPath(), "PelriNor", "OTX_Logs", "CustomReportsAutomation.Module.txt");
            Directory.CreateDirectory(Path.GetDirectoryName(log));
            File.WriteAllText(log, "module log");
            // A saved report of a kind the module cannot run (A/R Aging Summary).
            int reportID = NewReport(1, ReportManager.Group.AR, false, new CustomReports(), DailyAt(DateTime.Now, staff, "second@firm.test"));

            Send(new GenerateReportNowMessage { CustomReportID = reportID });

            var mail = WaitForMail(staff);
            Assert.NotNull(mail);
            Assert.Equal(new[] { staff }, mail.To);
            Assert.Equal("Error Encountered When Generating Requested Report.", mail.Subject);
            Assert.Equal("module log", File.ReadAllText(mail.Attachments["CustomReportsAutomation.Module.txt"]));
        }
    }
}
