using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Exchange.WebServices.Data;
using AlneBex.ServiceModel.Transport.OMX.ToClient;
using AlneBex.ServiceModel.Transport.OMX.ToService;
using AlroLor.Module.Jobs;
using AlroLor.Module.Models;
using AlroLor.Module.Utilities;
using Xunit;
using static AlroLor.Module.Tests.TestEnvironment;
using Status = AlroLor.Module.OMXUtility.OMXAuthenticationStatus;

namespace AlroLor.Module.Tests
{
    /// <summary>
    /// The Exchange module's jobs as the desktop asks for them through the service's transport
    /// handler, against the mailbox stand-in and the SQL Server stand-in.
    /// </summary>
    public class ExchangeModuleTests
    {
        private const string ContactSettings = "<ExchangeContactSettings><ContactSyncEnabled>True</ContactSyncEnabled><AddContacts>True</AddContacts><UpdateContacts>True</UpdateContacts></ExchangeContactSettings>";

        [Fact]
        public void ConnectionTestSucceedsAndIsCachedForTheHomeScreen()
        {
            NewMailbox(out var email);
            int employeeID = NewEmployee(email, Password, Mailbox.EwsUrl);

            var reply = Ask<ReturnTestEmployeeConnectionToExchangeMessage>(new TestEmployeeConnectionToExchangeMessage { ExchangeEmployeeID = employeeID });

            Assert.Equal((int)Status.AuthenticationSuccessful, reply.EmployeeAuthenticationStatusToExchange.AuthenticationStatus);
            Assert.Equal(Mailbox.EwsUrl, (string)Scalar("SELECT fldExchangeServerURL FROM tblEmployees WHERE fldEmployeeID = @p0", employeeID), StringComparer.OrdinalIgnoreCase);
            var homeLoad = Ask<ReturnSpecificEmployeeStatusConnectionMessageForHomeLoad>(new GetSpecficEmployeeStatusConnectionToExchangeForHomeLoadMessage { EmployeeID = employeeID });
            Assert.Equal((int)Status.AuthenticationSuccessful, homeLoad.EmployeeAuthenticationStatusToExchange.AuthenticationStatus);
        }

        [Fact]
        public void RefusedSignInIsReportedAndForgetsTheServerAddress()
        {
            NewMailbox(out var email);
            int employeeID = NewEmployee("CORP\\" + email, "wrong", Mailbox.EwsUrl);

            var reply = Ask<ReturnTestEmployeeConnectionToExchangeMessage>(new TestEmployeeConnectionToExchangeMessage { ExchangeEmployeeID = employeeID });

            // The address test is refused, and so is the Autodiscover retry it falls back to.
            Assert.Equal((int)Status.AutoDiscoverFailure, reply.EmployeeAuthenticationStatusToExchange.AuthenticationStatus);
            Assert.Null(Scalar("SELECT fldExchangeServerURL FROM tblEmployees WHERE fldEmployeeID = @p0", employeeID));
            var folders = Ask<ReturnAllContactFoldersMessage>(new GetAllContactFoldersMessage { EmployeeID = employeeID });
            Assert.Empty(folders.ContactFolders);
            Assert.Equal((int)Status.FolderRetrievalFailure, folders.AuthenticationStatus);
        }

        [Fact]
        public void WrongServerAddressIsReplacedByTheAutodiscoveredOne()
        {
            NewMailbox(out var email);
            int employeeID = NewEmployee(email, Password, "https://127.0.0.1:1/EWS/Exchange.asmx");

            var reply = Ask<ReturnTestEmployeeConnectionToExchangeMessage>(new TestEmployeeConnectionToExchangeMessage { ExchangeEmployeeID = employeeID });

            Assert.Equal((int)Status.AuthenticationSuccessful, reply.EmployeeAuthenticationStatusToExchange.AuthenticationStatus);
            Assert.Equal(Mailbox.EwsUrl, (string)Scalar("SELECT fldExchangeServerURL FROM tblEmployees WHERE fldEmployeeID = @p0", employeeID), StringComparer.OrdinalIgnoreCase);
        }

        [Fact]
        public void FolderListsHoldTheMailboxPathsOfTheirKind()
        {
            NewMailbox(out var email);
            int employeeID = NewEmployee(email, Password, Mailbox.EwsUrl);
            Ask<ReturnTestEmployeeConnectionToExchangeMessage>(new TestEmployeeConnectionToExchangeMessage { ExchangeEmployeeID = employeeID });

            var contacts = Ask<ReturnAllContactFoldersMessage>(new GetAllContactFoldersMessage { EmployeeID = employeeID });
            var mail = Ask<ReturnAllMailFoldersMessage>(new GetAllMailFoldersMessage { EmployeeID = employeeID });
            var calendars = Ask<ReturnAllCalendarFoldersMessage>(new GetAllCalendarFoldersMessage { EmployeeID = employeeID });

            // Hidden folders (Recipient Cache) are left out, as are Sync Issues and its subfolders from the mail list.
            Assert.Equal(new[] { "Contacts", @"Contacts\Clients" }, contacts.ContactFolders.Values.OrderBy(x => x));
            Assert.Equal(new[] { "Deleted Items", "Inbox", "Sent Items" }, mail.MailFolders.Values.OrderBy(x => x));
            Assert.Equal(new[] { "Calendar" }, calendars.CalendarFolders.Values);
            Assert.Equal((int)Status.AuthenticationSuccessful, mail.AuthenticationStatus);
        }

        [Fact]
        public void ContactSyncPushesLocalContactsWhileToggledOn()
        {
            var mailbox = NewMailbox(out var email);
            int employeeID = NewEmployee(email, Password, Mailbox.EwsUrl, ContactSettings);
            int contactID = NewContact("Pushed Ltd", "Paula", "Pusher", "paula@pushed.example");

            Tell(new ToggleContactSyncMessage { EmployeeID = employeeID, ContactSyncEnabled = true });
            Contact pushed = null;
            WaitFor(() => (pushed = LinkedContacts(mailbox).FirstOrDefault(x => x.Key == "OTContact-" + contactID).Value) != null);
            var job = QueuedJobs.Last();

            Assert.Equal(new[] { "Paula", "Pusher", "Pushed Ltd", "paula@pushed.example", "5551234" },
                new[] { pushed.GivenName, pushed.Surname, pushed.CompanyName, pushed.EmailAddresses[EmailAddressKey.EmailAddress1].Address, pushed.PhoneNumbers[PhoneNumberKey.BusinessPhone] });
            Assert.False(job.Canceled);

            Tell(new ToggleContactSyncMessage { EmployeeID = employeeID, ContactSyncEnabled = false });
            WaitFor(() => job.Canceled);
        }

        [Fact]
        public void CalendarSyncPullsAMailboxAppointmentIntoTheSchedule()
        {
            var mailbox = NewMailbox(out var email);
            int contactID = NewContact("Pulled Co " + Guid.NewGuid().ToString("N").Substring(0, 6), "Carl", "Caller", null);
            var company = (string)Scalar("SELECT fldCompanyName FROM tblContacts WHERE fldContactID = @p0", contactID);
            var start = DateTime.Today.AddDays(2).AddHours(10);
            var appointment = new Appointment(mailbox) { Subject = company + " ~ Quarterly review", Start = start, End = start.AddMinutes(90), Body = new MessageBody("Bring the figures") };
            appointment.Save(WellKnownFolderName.Calendar, SendInvitationsMode.SendToNone);
            int employeeID = NewEmployee(email, Password, Mailbox.EwsUrl, null,
                "{\"CalendarSyncEnabled\":true,\"AddAppointments\":true,\"UpdateAppointments\":true,\"ExchangeSyncAppointmentsFromDate\":\"" + DateTime.Today.ToString("yyyy-MM-dd") + "\"}");

            Tell(new ToggleCalendarSyncMessage { EmployeeID = employeeID, CalendarSyncEnabled = true });
            WaitFor(() => Scalar("SELECT COUNT(*) FROM tblSchedule WHERE fldScheduleEmployeeID = @p0 AND fldDisplayAs = @p1", employeeID, "Quarterly review").Equals(1));
            Tell(new StopAllJobsForCertainEmployeeMessage { EmployeeID = employeeID });

            var scheduleID = (int)Scalar("SELECT fldScheduleID FROM tblSchedule WHERE fldScheduleEmployeeID = @p0", employeeID);
            Assert.Equal(new object[] { "Quarterly review", start, start.AddMinutes(90), contactID, "Bring the figures" },
                new[] { "fldDisplayAs", "fldScheduleBegin", "fldScheduleEnd", "fldScheduleContactID", "fldScheduleNotes" }
                    .Select(x => Scalar($"SELECT {x} FROM tblSchedule WHERE fldScheduleID = @p0", scheduleID)));
            WaitFor(() => Appointment.Bind(mailbox, appointment.Id).TryGetProperty(OMXUtility.extendedPropertyOTLinkID, out string link) && link == "OTApt-" + scheduleID);
        }

        [Fact]
        public void MailIsFiledOnceThoughAnotherJobSavesItsEarlierCopyBetweenPasses()
        {
            var mailbox = NewMailbox(out var email);
            Scalar("INSERT INTO tblMyCompanyInfo (fldCompanyID, fldCompanyName, fldDocumentManageFoldersPath) VALUES (@p0, @p1, @p2)", CompanyID, "Mail Tests", Root + "/documents/");
            Scalar("INSERT INTO tblMyCompanyInfo2 (fldCompanyID) VALUES (@p0)", CompanyID);
            NewContact("Mailer Ltd", "Mia", "Mailer", "mia@mailer.example");
            new EmailMessage(mailbox) { Subject = "Signed letter", From = new EmailAddress("mia@mailer.example"), IsRead = true }.Save(WellKnownFolderName.Inbox);
            int employeeID = NewEmployee(email, Password, Mailbox.EwsUrl);
            Scalar("UPDATE tblEmployees SET fldExchangeMailSettings = @p0 WHERE fldEmployeeID = @p1",
                "{\"MailSyncEnabled\":true,\"InboxFolders\":[\"" + Folder.Bind(mailbox, WellKnownFolderName.Inbox).Id.UniqueId + "\"]}", employeeID);
            var employees = Get<Services.IEmployeeService>();
            var calendarCopy = employees.GetEmployee(x => x.EmployeeID == employeeID);

            var mailSync = new ToggleMailSyncMessage { EmployeeID = employeeID, MailSyncEnabled = true };
            var firstPass = Pass(employeeID, mailSync, x => x.ExchangeMailLastSyncDate, OMXUtility.nullDate);
            // The calendar job ends a pass begun before the mail pass.
            calendarCopy.ExchangeAppointmentLastSyncDate = DateTime.Now;
            employees.UpdateEmployee(calendarCopy);
            Pass(employeeID, mailSync, x => x.ExchangeMailLastSyncDate, firstPass);
            Tell(new StopAllJobsForCertainEmployeeMessage { EmployeeID = employeeID });

            Assert.Equal(1, Scalar("SELECT COUNT(*) FROM tblDocuments WHERE fldDocumentStaffID = @p0", employeeID));
        }

        [Fact]
        public void AppointmentEditedBetweenCalendarPassesStaysOneRowAndOneMailboxItem()
        {
            var mailbox = NewMailbox(out var email);
            int contactID = NewContact("Pushed Co " + Guid.NewGuid().ToString("N").Substring(0, 6), "Pia", "Planner", null);
            int employeeID = NewEmployee(email, Password, Mailbox.EwsUrl, null,
                "{\"CalendarSyncEnabled\":true,\"AddAppointments\":true,\"UpdateAppointments\":true,\"ExchangeSyncAppointmentsFromDate\":\"" + DateTime.Today.ToString("yyyy-MM-dd") + "\"}");
            var start = DateTime.Today.AddDays(3).AddHours(9);
            int scheduleID = Insert(@"INSERT INTO tblSchedule (fldScheduleEmployeeID, fldScheduleContactID, fldScheduleTypeID, fldScheduleBegin, fldScheduleEnd, fldScheduleDurationHr,
                fldScheduleDurationMin, fldDisplayAs, fldModifiedDate) VALUES (@p0, @p1, @p2, @p3, @p4, 1, 0, @p5, @p6)", employeeID, contactID, EventTypeID, start, start.AddHours(1), "Planning", DateTime.Now.AddMinutes(-5));

            var calendarSync = new ToggleCalendarSyncMessage { EmployeeID = employeeID, CalendarSyncEnabled = true };
            var firstPass = Pass(employeeID, calendarSync, x => x.ExchangeAppointmentLastSyncDate, OMXUtility.nullDate);
            System.Threading.Thread.Sleep(1000); // the sync compares to the second: a user's edit comes after the push's second
            Scalar("UPDATE tblSchedule SET fldDisplayAs = @p0, fldModifiedDate = @p1 WHERE fldScheduleID = @p2", "Planning, revised", DateTime.Now, scheduleID);
            Pass(employeeID, calendarSync, x => x.ExchangeAppointmentLastSyncDate, firstPass);
            Tell(new StopAllJobsForCertainEmployeeMessage { EmployeeID = employeeID });

            Assert.Equal(1, Scalar("SELECT COUNT(*) FROM tblSchedule WHERE fldScheduleEmployeeID = @p0", employeeID));
            var company = (string)Scalar("SELECT fldCompanyName FROM tblContacts WHERE fldContactID = @p0", contactID);
            Assert.Equal(new[] { company + " ~ Planning, revised" }, mailbox.FindItems(WellKnownFolderName.Calendar, new ItemView(10)).Select(x => x.Subject));
        }

        [Fact]
        public void SeriesRenamedInTheMailboxAfterItsWatermarkLapsedIsUpdatedNotImportedAgain()
        {
            var mailbox = NewMailbox(out var email);
            int contactID = NewContact("Series Co " + Guid.NewGuid().ToString("N").Substring(0, 6), "Rita", "Repeat", null);
            int employeeID = NewEmployee(email, Password, Mailbox.EwsUrl, null,
                "{\"CalendarSyncEnabled\":true,\"AddAppointments\":true,\"UpdateAppointments\":true,\"ExchangeSyncAppointmentsFromDate\":\"" + DateTime.Today.ToString("yyyy-MM-dd") + "\"}");
            // A repeat ID that is no appointment's schedule ID.
            int repeatID = Math.Max(Convert.ToInt32(Scalar("SELECT MAX(fldScheduleID) FROM tblSchedule")), Convert.ToInt32(Scalar("SELECT MAX(fldScheduleRepeatID) FROM tblScheduleRepeat") ?? 0)) + 100000;
            Scalar("INSERT INTO tblScheduleRepeat (fldScheduleRepeatID, fldDisplayAs) VALUES (@p0, @p1)", repeatID, "Weekly review");
            var start = DateTime.Today.AddDays(1).AddHours(9);
            foreach (var week in new[] { 0, 7, 14 })
                Insert(@"INSERT INTO tblSchedule (fldScheduleEmployeeID, fldScheduleContactID, fldScheduleTypeID, fldScheduleBegin, fldScheduleEnd, fldScheduleDurationHr,
                    fldScheduleDurationMin, fldDisplayAs, fldModifiedDate, fldScheduleRepeatID) VALUES (@p0, @p1, @p2, @p3, @p4, 1, 0, @p5, @p6, @p7)",
                    employeeID, contactID, EventTypeID, start.AddDays(week), start.AddDays(week).AddHours(1), "Weekly review", DateTime.Now.AddMinutes(-5), repeatID);

            var calendarSync = new ToggleCalendarSyncMessage { EmployeeID = employeeID, CalendarSyncEnabled = true };
            var firstPass = Pass(employeeID, calendarSync, x => x.ExchangeAppointmentLastSyncDate, OMXUtility.nullDate);
            System.Threading.Thread.Sleep(1000); // the sync compares to the second
            var series = mailbox.FindItems(WellKnownFolderName.Calendar, new ItemView(10)).OfType<Appointment>().Single();
            series.Subject = series.Subject.Replace("Weekly review", "Weekly review, moved");
            series.Update(ConflictResolutionMode.AlwaysOverwrite, SendInvitationsOrCancellationsMode.SendToNone);
            var settings = Newtonsoft.Json.Linq.JObject.Parse((string)Scalar("SELECT fldExchangeCalendarSettings FROM tblEmployees WHERE fldEmployeeID = @p0", employeeID));
            settings["CalendarSyncWatermark"] = "lapsed";
            Scalar("UPDATE tblEmployees SET fldExchangeCalendarSettings = @p0 WHERE fldEmployeeID = @p1", settings.ToString(), employeeID);
            Pass(employeeID, calendarSync, x => x.ExchangeAppointmentLastSyncDate, firstPass);
            Tell(new StopAllJobsForCertainEmployeeMessage { EmployeeID = employeeID });

            Assert.Equal(3, Scalar("SELECT COUNT(*) FROM tblSchedule WHERE fldScheduleEmployeeID = @p0", employeeID));
            Assert.Single(mailbox.FindItems(WellKnownFolderName.Calendar, new ItemView(10)));
        }

        [Fact]
        public void StopAllForOneEmployeeStopsOnlyThatEmployeesJobs()
        {
            NewMailbox(out var email);
            int employeeID = NewEmployee(email, Password, Mailbox.EwsUrl, ContactSettings);
            NewMailbox(out var otherEmail);
            int otherID = NewEmployee(otherEmail, Password, Mailbox.EwsUrl, ContactSettings);

            var scheduler = Get<IExchangeJobScheduler>();
            scheduler.StartNewContactSyncJob(employeeID);
            scheduler.StartNewTaskSyncJob(employeeID);
            var own = QueuedJobs.Skip(QueuedJobs.Count - 2).ToList();
            scheduler.StartNewContactSyncJob(otherID);
            var other = QueuedJobs.Last();

            Tell(new StopAllJobsForCertainEmployeeMessage { EmployeeID = employeeID });
            WaitFor(() => own.All(x => x.Canceled));

            Assert.False(other.Canceled);
            Assert.Equal(Status.NoExchangeConnection, Get<IExchangeServiceManagement>().exchangeServices[employeeID].EmployeeExchangeAuthenticationStatus);
            scheduler.StopAllJobs(otherID);
            Assert.True(other.Canceled);
        }

        [Fact]
        public void ServiceStartStartsTheStatusCheckAndServiceStopEndsIt()
        {
            var module = Get<Ioc.AlroLorStartUpModule>();
            var scheduler = Get<IExchangeJobScheduler>();

            module.Initialize();
            Assert.True(scheduler.HasCheckEmployeesExchangeAuthenticationJobStarted());
            module.Uninitialize();

            WaitFor(() => !scheduler.HasCheckEmployeesExchangeAuthenticationJobStarted());
        }

        [Fact]
        public void RecurrenceOfRepeatingAppointmentsIsFoundWithItsGaps()
        {
            // Mondays and Wednesdays at 9:00 for two weeks, the second Monday deleted.
            var monday = new DateTime(2024, 3, 4, 9, 0, 0);
            var events = new[] { 0, 2, 9 }.Select(d => new AppointmentModel { ScheduleBegin = monday.AddDays(d), Duration = 30, ScheduleRepeatID = 7 }).ToList();

            var model = Get<Services.IRecurrenceEngine>().GetRepeatingGroups(events)[7].RecurrenceModel;

            Assert.Equal(RecurrenceModel.RecurType.rcWeekly, model.RecurrenceType);
            Assert.Equal(new[] { DayOfWeek.Monday, DayOfWeek.Wednesday }, model.DaysOfWeek.ToArray());
            Assert.Equal(new[] { 4, 1 }, new[] { model.Occurrences, model.DeletedOccurrences });
            Assert.Equal(monday.AddDays(14), model.GetNext().Time(model.TimeOfDay));
        }

        /// <summary>Toggles a sync on, which runs a pass at once, and returns the sync date the pass saved.</summary>
        private static DateTime Pass(int employeeID, object toggle, Func<EmployeeModel, DateTime> syncDate, DateTime after)
        {
            var saved = after;
            Tell(toggle);
            WaitFor(() => (saved = syncDate(Get<Services.IEmployeeService>().GetEmployee(x => x.EmployeeID == employeeID))) > after);
            return saved;
        }

        private static Dictionary<string, Contact> LinkedContacts(ExchangeService mailbox)
        {
            return mailbox.FindItems(WellKnownFolderName.Contacts, new ItemView(100)).OfType<Contact>()
                .Where(x => x.TryGetProperty(OMXUtility.extendedPropertyOTLinkID, out string link))
                .ToDictionary(x => { x.TryGetProperty(OMXUtility.extendedPropertyOTLinkID, out string link); return link; });
        }
    }
}
