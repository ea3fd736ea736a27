using System;
using System.Linq;
using AutoReminderEngine.Classes;
using Xunit;
using static AutoReminderEngine.Tests.ReminderEnvironment;

namespace AutoReminderEngine.Tests
{
    /// <summary>
    /// What AutoReminder.GetFilteredSchedule finds due for one reminder at one quarter-hour slot.
    /// </summary>
    public class IntervalRuleTests
    {
        private static readonly DateTime Slot = new DateTime(2031, 3, 4, 10, 30, 0);

        private static int[] Due(int eventType, string intervalType, int amount, bool isEmail = true, DateTime? slot = null)
        {
            var reminder = new AutoReminder { sqlCon = Connection };
            return reminder.GetFilteredSchedule(0, eventType, intervalType, amount, slot ?? Slot, 1, isEmail).Select(x => x.ScheduleID).OrderBy(x => x).ToArray();
        }

        [Fact]
        public void TheWindowIsTheSlotsQuarterHourAtTheIntervalsDistance()
        {
            int eventType = NewEventType();
            int contactID = AddContact("Cy", "Day" + eventType, "cy@example.com", "", true, "0");
            DateTime tomorrow = Slot.AddDays(1);
            int first = AddAppointment(contactID, eventType, tomorrow, Slot, "Cy Day");
            int last = AddAppointment(contactID, eventType, tomorrow, Slot.AddMinutes(14), "Cy Day");
            AddAppointment(contactID, eventType, tomorrow, Slot.AddMinutes(15), "Cy Day");
            AddAppointment(contactID, eventType, tomorrow, Slot.AddMinutes(-1), "Cy Day");
            AddAppointment(contactID, eventType, Slot.AddDays(2), Slot, "Cy Day");
            int inTwoHours = AddAppointment(contactID, eventType, Slot, Slot.AddHours(2), "Cy Day");
            int inAWeek = AddAppointment(contactID, eventType, Slot.AddDays(7), Slot, "Cy Day");

            Assert.Equal(new[] { first, last }, Due(eventType, "Day(s)", 1));
            Assert.Equal(new[] { inTwoHours }, Due(eventType, "Hour(s)", 2));
            Assert.Equal(new[] { inAWeek }, Due(eventType, "Week(s)", 1));
        }

        [Fact]
        public void AnHourWindowPastMidnightFindsTheNextDaysEvent()
        {
            int eventType = NewEventType();
            int contactID = AddContact("Gus", "Late" + eventType, "gus@example.com", "", true, "0");
            DateTime lateSlot = new DateTime(2031, 3, 4, 23, 30, 0);
            int afterMidnight = AddAppointment(contactID, eventType, lateSlot.AddHours(1), lateSlot.AddHours(1), "Gus Late");

            Assert.Equal(new[] { afterMidnight }, Due(eventType, "Hour(s)", 1, slot: lateSlot));
        }

        [Fact]
        public void MonthWindowsNearMonthEndFindEachEventOnce()
        {
            int eventType = NewEventType();
            int contactID = AddContact("Hal", "Month" + eventType, "hal@example.com", "", true, "0");
            var days = new[] { new DateTime(2031, 2, 28), new DateTime(2031, 3, 29), new DateTime(2031, 3, 30), new DateTime(2031, 3, 31) };
            int[] events = days.Select(day => AddAppointment(contactID, eventType, day, Slot, "Hal Month")).ToArray();

            var runs = new[] { 28, 29, 30, 31 }.Select(day => new DateTime(2031, 1, day, 10, 30, 0)).Concat(new[] { new DateTime(2031, 2, 28, 10, 30, 0) });
            Assert.Equal(events, runs.SelectMany(run => Due(eventType, "Month(s)", 1, slot: run)).OrderBy(x => x));
        }

        [Fact]
        public void OnlyWhatTheContactAllowsIsDueAndThePersonNamedIsReminded()
        {
            int eventType = NewEventType();
            DateTime tomorrow = Slot.AddDays(1);
            int emails = AddContact("Di", "Mail" + eventType, "di@example.com", "", true, "0");
            int kid = Insert("INSERT INTO tblFamilyInfo (fldContactID, fldFirstName, fldLastName) VALUES (@p0, 'Kit', @p1)", emails, "Mail" + eventType);
            int forKid = AddAppointment(emails, eventType, tomorrow, Slot, "Kit Mail" + eventType);
            AddAppointment(emails, eventType, tomorrow, Slot, "Di Mail" + eventType, cancelled: true);
            int texts = AddContact("Ed", "Text" + eventType, "", "555", false, "1");
            int forTexts = AddAppointment(texts, eventType, tomorrow, Slot, "Ed Text" + eventType);

            var reminder = new AutoReminder { sqlCon = Connection };
            ScheduleItem email = Assert.Single(reminder.GetFilteredSchedule(0, eventType, "Day(s)", 1, Slot, 1, true).ToList());
            Assert.Equal(forKid, email.ScheduleID);
            Assert.Equal(kid, email.ReminderContactID);
            Assert.Equal(1, email.ReminderContactType);
            ScheduleItem text = Assert.Single(reminder.GetFilteredSchedule(0, eventType, "Day(s)", 1, Slot, 3, false).ToList());
            Assert.Equal(forTexts, text.ScheduleID);
            Assert.Equal(2, text.ReminderContactType);
            Assert.True(text.isText);
        }
    }
}
