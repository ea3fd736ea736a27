using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
using D3COMSvr;
using LinqLayer;
using Xunit;

namespace PrireRia.Tests
{
    /// <summary>
    /// The scan's own steps below the licence check (the licence stand-in refuses, so the scan itself
    /// never runs): a contact with an upcoming and a completed appointment is extracted, posted to the
    /// COM stand-in, and the sync is written to DemandForceLog.
    /// </summary>
    [Collection("Service")]
    public class ScannerTests
    {
        private readonly ServiceFixture fixture;

        public ScannerTests(ServiceFixture fixture)
        {
            this.fixture = fixture;
        }

        [Fact]
        public void ScanStepsPostContactAppointmentAndTransactionAndLogTheSync()
        {
            var settings = new SyncSettings { ScheduleTypes = new List<int> { 1 }, ContactTypes = new List<int> { 0 }, EntityTypes = new List<int> { 0 } };
            fixture.SetCompany("Scan Company", settings);
            int contactID = Convert.ToInt32(fixture.Run(
                "INSERT INTO tblContacts (fldCompanyName, fldFirstName, fldLastName, fldCurrent, fldCompanyID, fldMainPhone, fldWorkPhone, " +
                "fldHomePhone, fldMobilePhone, fldPager) VALUES (@name, 'John', 'Smith', 1, 0, '(555) 010-0100', '', '', '', ''); " +
                "SELECT CONVERT(int, SCOPE_IDENTITY())", "@name", "Smith, John"));
            int upcoming = AddAppointment(contactID, DateTime.Today.AddDays(3).AddHours(9), false);
            int completed = AddAppointment(contactID, DateTime.Today.AddDays(-2).AddHours(9), true);

            var results = new ScanResults();
            var busLoc = new DFBusinessLocation();
            busLoc.Init();
            busLoc.License = Storage.GetDFKey();
            busLoc.UserName = Storage.GetDFUserName();
            busLoc.Password = Storage.GetDFPassword();
            typeof(Scanner).GetField("FirstVisits", Static).SetValue(null, Storage.GetFirstVisits());
            typeof(Scanner).GetField("LastVisits", Static).SetValue(null, Storage.GetLastVisits());
            using (var contacts = new ContactManager(true))
            using (var schedule = new ScheduleManager(DateTime.Now.Date.AddDays(-14), DateTime.Now.Date.AddDays(209)))
            using (var timeCards = new TimeCardManager(DateTime.Now.Date.AddDays(-14), DateTime.Now.Date.AddDays(1), true))
            {
                var customer = new DFCustomer();
                var xCust = (XElement)ServiceFixture.Call(typeof(Scanner), "ExtractContact", new EntityTypeManager(), contacts.First(c => c.ContactID == contactID), customer);
                string err = "";
                Assert.True(busLoc.AddCustomer(customer, ref err));
                results.ContactCount++;
                err = (string)ServiceFixture.Call(typeof(Scanner), "ExtractAppointments", results, settings, busLoc, err,
                    schedule.Where(a => a.ContactID == contactID).ToList(), contactID.ToString(), xCust);
                ServiceFixture.Call(typeof(Scanner), "ExtractTransactions", results, settings, busLoc, err, contactID, timeCards, xCust);
            }
            var scanner = System.Runtime.Serialization.FormatterServices.GetUninitializedObject(typeof(Scanner));
            var upload = new object[] { busLoc, "" };
            Assert.True((bool)typeof(Scanner).GetMethod("AttemptUpload", Instance).Invoke(scanner, upload));
            results.Completed = true;
            Scanner.WriteToLog(results);

            var customerPosted = DFBusinessLocation.Posted.Last().Elements("Customer").Single();
            Assert.Equal(contactID.ToString(), (string)customerPosted.Attribute("id"));
            Assert.Equal("John", (string)customerPosted.Attribute("firstName"));
            Assert.Equal("5550100100", (string)customerPosted.Attribute("homePhone"));
            Assert.Equal(upcoming.ToString(), (string)customerPosted.Element("Appointment").Attribute("id"));
            Assert.Equal(completed + "tc", (string)customerPosted.Element("Transaction").Attribute("id"));
            Assert.Equal("PRODUCTION", (string)DFBusinessLocation.Posted.Last().Attribute("server"));
            using (var log = new DemandForceLogManager())
            {
                var entry = log.OrderBy(e => e.LogID).Last();
                Assert.True(entry.Successful);
                Assert.Equal(1, entry.ContactsSynced);
                Assert.Equal(1, entry.AppointmentsSynced);
                Assert.Contains("1 Contacts, 1 Appointments, and 1 Transactions", entry.RawData);
            }
        }

        [Fact]
        public void CompletedAppointmentWithAWorkCodeIsSentWithTheWorkCodesNumber()
        {
            int workCodeID = Convert.ToInt32(fixture.Run(
                "INSERT INTO valTblWorkCodes (fldWorkCodeDesc, fldWorkCodeNumeric) VALUES ('Cleaning', 'WC-7'); SELECT CONVERT(int, SCOPE_IDENTITY())"));
            int completed = AddAppointment(1, DateTime.Today.AddDays(-2).AddHours(9), true);
            fixture.Run("UPDATE tblSchedule SET fldWorkCodeID = @code WHERE fldScheduleID = @id", "@code", workCodeID, "@id", completed);
            var busLoc = new DFBusinessLocation();
            busLoc.Init();
            var customer = new DFCustomer();
            customer.Create("1");
            string err = "";
            Assert.True(busLoc.AddCustomer(customer, ref err));
            var xCust = new XElement("Customer");
            using (var schedule = new ScheduleManager(DateTime.Now.Date.AddDays(-14), DateTime.Now.Date))
            {
                ServiceFixture.Call(typeof(Scanner), "ExtractAppointmentTransaction", new ScanResults(), new SyncSettings(), busLoc, err,
                    schedule.First(a => a.ScheduleID == completed), xCust);
            }
            Assert.Equal("WC-7", (string)xCust.Element("Transaction").Attribute("code"));
        }

        private const System.Reflection.BindingFlags Static = System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static;
        private const System.Reflection.BindingFlags Instance = System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance;

        private int AddAppointment(int contactID, DateTime begin, bool completed)
        {
            return Convert.ToInt32(fixture.Run(
                "INSERT INTO tblSchedule (fldScheduleContactID, fldScheduleEmployeeID, fldScheduleDate, fldScheduleBegin, fldScheduleEnd, " +
                "fldScheduleTypeID, fldScheduleCompleted, fldScheduleCancelled) VALUES (@contact, 1, @date, @begin, @end, 1, @completed, 0); " +
                "SELECT CONVERT(int, SCOPE_IDENTITY())",
                "@contact", contactID, "@date", begin.Date, "@begin", begin, "@end", begin.AddMinutes(45), "@completed", completed));
        }
    }
}
