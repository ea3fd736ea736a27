using System;
using System.Linq;
using LinqLayer;

namespace ReportsGenerator
{
    public static partial class ReportGenerator
    {
        /// <summary>
        /// The report's next delivery date after its current one (today when none is set), by its
        /// delivery settings: every DeliveryInterval days; weeks on the days of the week mask; months
        /// or years (in DeliveryMonthOfYear) on DeliveryDayOfMonth (cut to the month's length) or, with
        /// a DeliveryInstance, on the first ... fourth or last of the month's days in the week mask.
        /// With includeStartDate the current date itself counts when it fits. A series that has
        /// fallen behind moves on to its first run time still ahead, so missed runs are not made one
        /// after another.
        /// </summary>
        public static DateTime GenerateNextOccurrenceInSeries(CustomReports customReport, bool includeStartDate)
        {
            var settings = customReport.AutomationSettings;
            var start = settings.NextDeliveryDate == Utility.NullDate ? DateTime.Today : settings.NextDeliveryDate.Date;
            var next = NextOccurrence(settings, start, includeStartDate);
            while (next.Add(settings.DeliveryTime.TimeOfDay) <= DateTime.Now)
            {
                next = NextOccurrence(settings, next, false);
            }
            return next;
        }

        private static DateTime NextOccurrence(CustomReportAutomationSettings settings, DateTime after, bool inclusive)
        {
            var interval = Math.Max(1, settings.DeliveryInterval);
            Func<DateTime, bool> isAhead = day => day > after || (inclusive && day == after);
            switch (settings.DeliveryRecurrenceType)
            {
                case Utility.AutomationRecurType.Weekly:
                    var days = settings.DeliveryDayOfTheWeekMask == Utility.AutomationDaysOfWeek.None ? DayFlag(after) : settings.DeliveryDayOfTheWeekMask;
                    // Weeks start on Sunday and are counted from the week of the current date.
                    for (var week = after.AddDays(-(int)after.DayOfWeek); ; week = week.AddDays(7 * interval))
                    {
                        var day = Enumerable.Range(0, 7).Select(x => week.AddDays(x)).FirstOrDefault(x => isAhead(x) && days.HasFlag(DayFlag(x)));
                        if (day != default(DateTime))
                        {
                            return day;
                        }
                    }
                case Utility.AutomationRecurType.Monthly:
                case Utility.AutomationRecurType.Yearly:
                    var yearly = settings.DeliveryRecurrenceType == Utility.AutomationRecurType.Yearly;
                    var firstMonth = yearly && settings.DeliveryMonthOfYear != Utility.AutomationMonths.None ? (int)settings.DeliveryMonthOfYear : after.Month;
                    for (var month = new DateTime(after.Year, firstMonth, 1); ; month = month.AddMonths(yearly ? 12 * interval : interval))
                    {
                        var day = DayInMonth(settings, month);
                        if (isAhead(day))
                        {
                            return day;
                        }
                    }
                default:
                    return inclusive ? after : after.AddDays(interval);
            }
        }

        private static DateTime DayInMonth(CustomReportAutomationSettings settings, DateTime month)
        {
            var length = DateTime.DaysInMonth(month.Year, month.Month);
            if (settings.DeliveryInstance == Utility.AutomationInstance.None)
            {
                return month.AddDays(Math.Min(Math.Max(1, settings.DeliveryDayOfMonth), length) - 1);
            }
            var days = Enumerable.Range(0, length).Select(x => month.AddDays(x))
                                 .Where(x => settings.DeliveryDayOfTheWeekMask == Utility.AutomationDaysOfWeek.None || settings.DeliveryDayOfTheWeekMask.HasFlag(DayFlag(x))).ToList();
            return settings.DeliveryInstance == Utility.AutomationInstance.Last ? days.Last() : days[(int)settings.DeliveryInstance - 1];
        }

        private static Utility.AutomationDaysOfWeek DayFlag(DateTime day)
        {
            return (Utility.AutomationDaysOfWeek)(1 << (int)day.DayOfWeek);
        }
    }
}
