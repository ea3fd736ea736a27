using System;
using LinqLayer;
using ReportsGenerator;
using Xunit;

namespace CustomReportsAutomation.Module.Tests
{
    /// <summary>
    /// The next delivery date the report job saves after each run.
    /// </summary>
    public class NextOccurrenceTests
    {
        private static DateTime Next(Utility.AutomationRecurType recurrence, int interval, Utility.AutomationDaysOfWeek days, int dayOfMonth,
                                     Utility.AutomationInstance instance, Utility.AutomationMonths month, DateTime current)
        {
            var report = new CustomReports(new ReportsCustom());
            report.AutomationSettings = new CustomReportAutomationSettings
            {
                NextDeliveryDate = current, DeliveryTime = new DateTime(1899, 12, 30, 7, 30, 0), DeliveryRecurrenceType = recurrence, DeliveryInterval = interval,
                DeliveryDayOfTheWeekMask = days, DeliveryDayOfMonth = dayOfMonth, DeliveryInstance = instance, DeliveryMonthOfYear = month,
            };
            return ReportGenerator.GenerateNextOccurrenceInSeries(report, false);
        }

        [Theory]
        [InlineData(Utility.AutomationRecurType.Daily, 3, 0, 0, 0, 0, "2031-03-10", "2031-03-13")]
        // Every second week on Monday and Wednesday: the Wednesday of the same week, then the Monday two weeks on.
        [InlineData(Utility.AutomationRecurType.Weekly, 2, 2 | 8, 0, 0, 0, "2031-03-10", "2031-03-12")]
        [InlineData(Utility.AutomationRecurType.Weekly, 2, 2 | 8, 0, 0, 0, "2031-03-12", "2031-03-24")]
        // The 31st in a month of 28 days.
        [InlineData(Utility.AutomationRecurType.Monthly, 1, 0, 31, 0, 0, "2031-01-31", "2031-02-28")]
        // The last Friday of the month.
        [InlineData(Utility.AutomationRecurType.Monthly, 1, 32, 0, 5, 0, "2031-03-28", "2031-04-25")]
        [InlineData(Utility.AutomationRecurType.Yearly, 1, 0, 15, 0, 3, "2031-03-15", "2032-03-15")]
        public void NextDeliveryFollowsTheSchedule(Utility.AutomationRecurType recurrence, int interval, int days, int dayOfMonth, int instance, int month,
                                                   string current, string expected)
        {
            Assert.Equal(DateTime.Parse(expected), Next(recurrence, interval, (Utility.AutomationDaysOfWeek)days, dayOfMonth,
                                                        (Utility.AutomationInstance)instance, (Utility.AutomationMonths)month, DateTime.Parse(current)));
        }

        [Fact]
        public void SeriesThatFellBehindResumesAtItsNextRunAhead()
        {
            var next = Next(Utility.AutomationRecurType.Daily, 1, Utility.AutomationDaysOfWeek.None, 0, Utility.AutomationInstance.None,
                            Utility.AutomationMonths.None, DateTime.Today.AddDays(-10));
            Assert.Equal(DateTime.Now.TimeOfDay < new TimeSpan(7, 30, 0) ? DateTime.Today : DateTime.Today.AddDays(1), next);
        }
    }
}
