using System;
using System.Linq;
using NotificationHub;
using Xunit;
using static AutoReminderEngine.Tests.ReminderEnvironment;

namespace AutoReminderEngine.Tests
{
    /// <summary>
    /// The engine's cycle as the service runs it: due reminders go to the notification hub and into
    /// tblEmailLog.
    /// </summary>
    public class AutoEngineTests
    {
        [Fact]
        public void ADueAppointmentIsSentByEmailAndTextAndLogged()
        {
            int eventType = NewEventType();
            string tag = eventType.ToString();
            int contactID = AddContact("Ann", "Lee" + tag, "ann" + tag + "@example.com", "555" + tag, true, "1");
            int intervalID = AddInterval(eventType, "Day(s)", 1, true);
            try
            {
                DateTime slot = QuarterHourSlot();
                DateTime begin = slot.AddDays(1).AddMinutes(5);
                int scheduleID = AddAppointment(contactID, eventType, begin, begin, "Ann Lee" + tag);

                using (NotificationService.Open(HubAddress))
                    RunOneCycle();

                EmailMessage email = Assert.Single(NotificationService.Emails.Where(x => x.To == "ann" + tag + "@example.com"));
                Assert.False(string.IsNullOrEmpty(email.Subject));
                Assert.Contains(begin.ToLongDateString(), email.HtmlBody);
                TextMessage text = Assert.Single(NotificationService.Texts.Where(x => x.SendTo == "555" + tag));
                Assert.Contains(begin.ToShortTimeString(), text.TextData);
                Assert.Equal(new[] { 1, 3 }, LoggedReminders(scheduleID));
            }
            finally
            {
                Scalar("DELETE FROM tblAutoReminderIntervals WHERE fldAutoReminderID = @p0", intervalID);
            }
        }

        [Fact]
        public void ASendThatFailsIsReportedAndTheReminderStaysLogged()
        {
            int eventType = NewEventType();
            string tag = eventType.ToString();
            int contactID = AddContact("Bob", "Ray" + tag, "bob" + tag + "@example.com", "", true, "0");
            int intervalID = AddInterval(eventType, "Day(s)", 1, false);
            try
            {
                DateTime slot = QuarterHourSlot();
                int scheduleID = AddAppointment(contactID, eventType, slot.AddDays(1), slot.AddDays(1), "Bob Ray" + tag);

                string log = RunOneCycle();

                Assert.Contains("Error with sending email data to Notification Hub", log);
                Assert.Contains("Result: 0 Emails to send", log);
                Assert.Empty(NotificationService.Emails.Where(x => x.To == "bob" + tag + "@example.com"));
                Assert.Equal(new[] { 1 }, LoggedReminders(scheduleID));
            }
            finally
            {
                Scalar("DELETE FROM tblAutoReminderIntervals WHERE fldAutoReminderID = @p0", intervalID);
            }
        }

        private static int[] LoggedReminders(int scheduleID)
        {
            var reminders = new System.Collections.Generic.List<int>();
            using (var connection = new System.Data.SqlClient.SqlConnection(Connection))
            using (var command = new System.Data.SqlClient.SqlCommand("SELECT fldAutoReminderNum FROM tblEmailLog WHERE fldScheduleID = @p0 ORDER BY fldAutoReminderNum", connection))
            {
                command.Parameters.AddWithValue("@p0", scheduleID);
                connection.Open();
                using (var reader = command.ExecuteReader())
                    while (reader.Read())
                        reminders.Add(reader.GetInt32(0));
            }
            return reminders.ToArray();
        }
    }
}
