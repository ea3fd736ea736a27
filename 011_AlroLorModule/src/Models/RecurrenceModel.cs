using System;
using System.Collections.Generic;
using System.Linq;

namespace AlroLor.Module.Models
{
    /// <summary>
    /// The pattern of a repeating series in the database, which stores only the occurrences: a
    /// daily, weekly, monthly or yearly rule from PatternStart, and the dates generated so far, each
    /// holding its appointment or none when that occurrence was deleted. Occurrences counts every
    /// generated date, DeletedOccurrences the empty ones; PatternEnd is the last generated date.
    /// </summary>
    public class RecurrenceModel
    {
        public enum RecurType
        {
            rcDaily,
            rcWeekly,
            rcMonthly,
            rcYearly
        }

        private readonly SortedDictionary<DateTime, AppointmentModel> _occurrences = new SortedDictionary<DateTime, AppointmentModel>();

        public RecurType RecurrenceType { get; set; }
        public int Interval { get; set; } = 1;
        public List<DayOfWeek> DaysOfWeek { get; set; } = new List<DayOfWeek>();
        public int DayOfMonth { get; set; }
        public int MonthOfYear { get; set; }
        public DateTime PatternStart { get; set; }
        public TimeSpan TimeOfDay { get; set; }
        public int Duration { get; set; }

        public int Occurrences => _occurrences.Count;

        public int DeletedOccurrences => _occurrences.Count(x => x.Value == null);

        public DateTime PatternEnd => _occurrences.Count > 0 ? _occurrences.Keys.Last() : PatternStart.AddDays(-1);

        /// <summary>Every generated date, in order.</summary>
        public IEnumerable<DateTime> Dates => _occurrences.Keys;

        public IEnumerable<AppointmentModel> Events => _occurrences.Values.Where(x => x != null);

        public IEnumerable<DateTime> DeletedDates => _occurrences.Where(x => x.Value == null).Select(x => x.Key);

        public bool Fits(DateTime date)
        {
            date = date.Date;
            if (date < PatternStart.Date)
            {
                return false;
            }
            switch (RecurrenceType)
            {
                case RecurType.rcDaily:
                    return (date - PatternStart.Date).Days % Interval == 0;
                case RecurType.rcWeekly:
                    var firstWeek = PatternStart.Date.AddDays(-(int)PatternStart.DayOfWeek);
                    return (date - firstWeek).Days / 7 % Interval == 0 && DaysOfWeek.Contains(date.DayOfWeek);
                case RecurType.rcMonthly:
                    var months = (date.Year - PatternStart.Year) * 12 + date.Month - PatternStart.Month;
                    return months % Interval == 0 && date.Day == Math.Min(DayOfMonth, DateTime.DaysInMonth(date.Year, date.Month));
                default:
                    return date.Month == MonthOfYear && date.Day == Math.Min(DayOfMonth, DateTime.DaysInMonth(date.Year, date.Month));
            }
        }

        /// <summary>The date of the next occurrence after the ones generated so far.</summary>
        public DateTime GetNext()
        {
            var date = _occurrences.Count > 0 ? PatternEnd.AddDays(1) : PatternStart.Date;
            while (!Fits(date))
            {
                date = date.AddDays(1);
            }
            return date;
        }

        public void AddMissingOccurrence()
        {
            _occurrences[GetNext()] = null;
        }

        /// <summary>Records the appointment on the next date and returns that occurrence's start.</summary>
        public DateTime AddOccurrence(AppointmentModel appointment)
        {
            var date = GetNext();
            _occurrences[date] = appointment;
            return date + TimeOfDay;
        }

        public AppointmentModel GetOccurrence(DateTime originalDate)
        {
            return _occurrences.TryGetValue(originalDate.Date, out var appointment) ? appointment : null;
        }

        public void DeleteOccurrence(DateTime originalDate)
        {
            if (_occurrences.ContainsKey(originalDate.Date))
            {
                _occurrences[originalDate.Date] = null;
            }
        }

        public void UpdateOccurrence(DateTime originalDate, AppointmentModel appointment)
        {
            _occurrences[originalDate.Date] = appointment;
        }

        /// <summary>Takes over another model's rule; the generated dates stay until Initialize.</summary>
        public void UpdateDefinition(RecurrenceModel definition)
        {
            RecurrenceType = definition.RecurrenceType;
            Interval = definition.Interval;
            DaysOfWeek = definition.DaysOfWeek.ToList();
            DayOfMonth = definition.DayOfMonth;
            MonthOfYear = definition.MonthOfYear;
            PatternStart = definition.PatternStart;
            TimeOfDay = definition.TimeOfDay;
            Duration = definition.Duration;
        }

        /// <summary>
        /// Starts the pattern at the given start and lays the appointments on its dates up to the
        /// last of them: a date without an appointment counts as a deleted occurrence, an
        /// appointment on no date of the pattern is left out.
        /// </summary>
        public void Initialize(DateTime start, int duration, List<AppointmentModel> events)
        {
            PatternStart = start.Date;
            TimeOfDay = start.TimeOfDay;
            Duration = duration;
            _occurrences.Clear();
            if (events.Count == 0)
            {
                return;
            }
            var byDate = events.GroupBy(x => x.ScheduleBegin.Date).ToDictionary(x => x.Key, x => x.First());
            var last = byDate.Keys.Max();
            for (var date = GetNext(); date <= last; date = GetNext())
            {
                _occurrences[date] = byDate.TryGetValue(date, out var appointment) ? appointment : null;
            }
        }

        /// <summary>
        /// The rule that explains the appointments' dates with the fewest gaps (yearly, monthly,
        /// weekly on one day, daily, weekly on several days, in that order when equal), laid out
        /// over them.
        /// </summary>
        public static RecurrenceModel FromEvents(List<AppointmentModel> events)
        {
            var ordered = events.OrderBy(x => x.ScheduleBegin).ToList();
            var first = ordered.First();
            var dates = ordered.Select(x => x.ScheduleBegin.Date).Distinct().ToList();
            var start = dates[0];
            var candidates = new List<RecurrenceModel>();
            if (dates.All(x => x.Month == start.Month && x.Day == start.Day))
            {
                candidates.Add(new RecurrenceModel { RecurrenceType = RecurType.rcYearly, MonthOfYear = start.Month, DayOfMonth = start.Day });
            }
            if (dates.All(x => x.Day == start.Day))
            {
                var months = Gcd(dates.Select(x => (x.Year - start.Year) * 12 + x.Month - start.Month));
                candidates.Add(new RecurrenceModel { RecurrenceType = RecurType.rcMonthly, Interval = months, DayOfMonth = start.Day });
            }
            var firstWeek = start.AddDays(-(int)start.DayOfWeek);
            var days = dates.Select(x => x.DayOfWeek).Distinct().OrderBy(x => x).ToList();
            var weekly = new RecurrenceModel { RecurrenceType = RecurType.rcWeekly, Interval = Gcd(dates.Select(x => (x - firstWeek).Days / 7)), DaysOfWeek = days };
            if (days.Count == 1)
            {
                candidates.Add(weekly);
            }
            candidates.Add(new RecurrenceModel { RecurrenceType = RecurType.rcDaily, Interval = Gcd(dates.Select(x => (x - start).Days)) });
            if (days.Count > 1)
            {
                candidates.Add(weekly);
            }
            foreach (var candidate in candidates)
            {
                candidate.Initialize(first.ScheduleBegin, first.Duration, ordered);
            }
            return candidates.Where(x => x.Events.Count() == dates.Count).OrderBy(x => x.DeletedOccurrences).First();
        }

        private static int Gcd(IEnumerable<int> values)
        {
            var result = 0;
            foreach (var value in values)
            {
                for (int a = result, b = value; ; )
                {
                    if (b == 0)
                    {
                        result = a;
                        break;
                    }
                    var r = a % b;
                    a = b;
                    b = r;
                }
            }
            return Math.Max(result, 1);
        }
    }
}
