// Stand-in for the Exchange Web Services managed API: appointments and recurring series. A series is
// one master item holding its pattern and the original starts of its deleted occurrences; a changed
// occurrence is an exception item pointing at its master. Occurrences themselves are not stored:
// their ids ("OCC|master|original start") are worked out from the master here.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Newtonsoft.Json.Linq;

namespace Microsoft.Exchange.WebServices.Data
{
    public enum AppointmentType
    {
        Single,
        Occurrence,
        Exception,
        RecurringMaster,
    }

    public enum DayOfTheWeek
    {
        Sunday,
        Monday,
        Tuesday,
        Wednesday,
        Thursday,
        Friday,
        Saturday,
    }

    public enum Month
    {
        January = 1,
        February,
        March,
        April,
        May,
        June,
        July,
        August,
        September,
        October,
        November,
        December,
    }

    public sealed class OccurrenceInfo
    {
        internal OccurrenceInfo(ItemId itemId, DateTime start, DateTime end, DateTime originalStart)
        {
            ItemId = itemId;
            Start = start;
            End = end;
            OriginalStart = originalStart;
        }

        public ItemId ItemId { get; }

        public DateTime Start { get; }

        public DateTime End { get; }

        public DateTime OriginalStart { get; }
    }

    public sealed class DeletedOccurrenceInfo
    {
        internal DeletedOccurrenceInfo(DateTime originalStart)
        {
            OriginalStart = originalStart;
        }

        public DateTime OriginalStart { get; }
    }

    public sealed class OccurrenceInfoCollection : IEnumerable<OccurrenceInfo>
    {
        private readonly List<OccurrenceInfo> items;

        internal OccurrenceInfoCollection(List<OccurrenceInfo> items)
        {
            this.items = items;
        }

        public int Count => items.Count;

        public IEnumerator<OccurrenceInfo> GetEnumerator() => items.GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public sealed class DeletedOccurrenceInfoCollection : IEnumerable<DeletedOccurrenceInfo>
    {
        private readonly List<DeletedOccurrenceInfo> items;

        internal DeletedOccurrenceInfoCollection(List<DeletedOccurrenceInfo> items)
        {
            this.items = items;
        }

        public int Count => items.Count;

        public IEnumerator<DeletedOccurrenceInfo> GetEnumerator() => items.GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class Appointment : Item
    {
        private const string OccurrencePrefix = "OCC|";

        public Appointment(ExchangeService service) : base(service)
        {
        }

        internal Appointment(ExchangeService service, JObject data) : base(service, data)
        {
        }

        internal override string DefaultItemClass => "IPM.Appointment";

        public DateTime Start { get => GetTime("Start"); set => SetTime("Start", value); }

        public DateTime End { get => GetTime("End"); set => SetTime("End", value); }

        public bool IsAllDayEvent { get => (bool?)Data["IsAllDayEvent"] ?? false; set => Data["IsAllDayEvent"] = value; }

        public string Location { get => (string)Data["Location"]; set => Data["Location"] = value; }

        public TimeSpan Duration => End - Start;

        public AppointmentType AppointmentType =>
            Data["Recurrence"] is JObject ? AppointmentType.RecurringMaster
            : Data["MasterId"] == null ? AppointmentType.Single
            : (bool?)Data["Virtual"] == true ? AppointmentType.Occurrence : AppointmentType.Exception;

        public Recurrence Recurrence
        {
            get => Data["Recurrence"] is JObject recurrence ? Recurrence.FromJson(recurrence) : null;
            set => Data["Recurrence"] = value?.ToJson();
        }

        public DateTime OriginalStart => GetTime("OriginalStart");

        public OccurrenceInfo FirstOccurrence => Recurrence == null ? null : Occurrences().Select(Info).FirstOrDefault();

        public DeletedOccurrenceInfoCollection DeletedOccurrences
        {
            get
            {
                var deleted = DeletedStarts().Select(x => new DeletedOccurrenceInfo(x.ToLocalTime())).ToList();
                return deleted.Count == 0 ? null : new DeletedOccurrenceInfoCollection(deleted);
            }
        }

        public OccurrenceInfoCollection ModifiedOccurrences
        {
            get
            {
                var modified = ((JArray)Data["ModifiedOccurrences"] ?? new JArray()).Select(x => new OccurrenceInfo(new ItemId((string)x["Id"]),
                    x["Start"].ToObject<DateTime>().ToLocalTime(), x["End"].ToObject<DateTime>().ToLocalTime(), x["OriginalStart"].ToObject<DateTime>().ToLocalTime())).ToList();
                return modified.Count == 0 ? null : new OccurrenceInfoCollection(modified);
            }
        }

        public void Save(FolderId destinationFolderId, SendInvitationsMode sendInvitationsMode) => Save(destinationFolderId);

        /// <summary>Changing an occurrence turns it into an exception item of its series.</summary>
        public void Update(ConflictResolutionMode conflictResolutionMode, SendInvitationsOrCancellationsMode sendInvitationsOrCancellationsMode)
        {
            if (AppointmentType == AppointmentType.Occurrence)
            {
                Data.Remove("Id");
                Data.Remove("Virtual");
                Save(ParentFolderId);
                return;
            }
            Update(conflictResolutionMode);
        }

        /// <summary>Deleting an occurrence or exception adds its original start to the series' deleted occurrences.</summary>
        public void Delete(DeleteMode deleteMode, SendCancellationsMode sendCancellationsMode) => Delete(deleteMode);

        public static new Appointment Bind(ExchangeService service, ItemId id)
        {
            if (!IsOccurrenceId(id.UniqueId))
            {
                return (Appointment)Item.FromJson(service, (JObject)service.Call("GetItem", new JObject { ["Id"] = id.UniqueId }));
            }
            var parts = id.UniqueId.Split('|');
            var master = Bind(service, new ItemId(parts[1]));
            var originalStart = new DateTime(long.Parse(parts[2]), DateTimeKind.Utc);
            var exception = master.ModifiedOccurrences?.FirstOrDefault(x => x.OriginalStart.ToUniversalTime() == originalStart);
            if (exception != null)
            {
                return Bind(service, exception.ItemId);
            }
            if (master.DeletedStarts().Contains(originalStart) || !master.Occurrences().Contains(originalStart.ToLocalTime()))
            {
                throw new ServiceResponseException(ServiceError.ErrorItemNotFound, "The specified object was not found in the store.");
            }
            return master.Occurrence(originalStart.ToLocalTime());
        }

        public static Appointment BindToRecurringMaster(ExchangeService service, ItemId occurrenceId)
        {
            var item = Bind(service, occurrenceId);
            return item.Data["MasterId"] != null ? Bind(service, new ItemId((string)item.Data["MasterId"])) : item;
        }

        public static Appointment BindToOccurrence(ExchangeService service, ItemId recurringMasterId, int occurrenceIndex)
        {
            var master = Bind(service, recurringMasterId);
            var originalStart = master.Occurrences().Skip(occurrenceIndex - 1).First();
            return Bind(service, new ItemId(OccurrenceId(master.Id.UniqueId, originalStart)));
        }

        internal static bool IsOccurrenceId(string id) => id != null && id.StartsWith(OccurrencePrefix);

        private static string OccurrenceId(string masterId, DateTime originalStart) => OccurrencePrefix + masterId + "|" + originalStart.ToUniversalTime().Ticks;

        /// <summary>The series' occurrences (deleted ones included) up to the given time, in local time.</summary>
        internal IEnumerable<DateTime> Occurrences(DateTime? until = null)
        {
            var timeOfDay = Start.TimeOfDay;
            return Recurrence.Dates().Select(d => d + timeOfDay).TakeWhile(d => !until.HasValue || d <= until.Value);
        }

        internal List<DateTime> DeletedStarts() => ((JArray)Data["DeletedOccurrences"] ?? new JArray()).Select(x => x.ToObject<DateTime>().ToUniversalTime()).ToList();

        internal IEnumerable<Appointment> ExpandOccurrences(List<Appointment> all, DateTime from, DateTime to)
        {
            var deleted = DeletedStarts();
            var exceptions = all.Where(a => (string)a.Data["MasterId"] == Id.UniqueId).ToDictionary(a => a.OriginalStart.ToUniversalTime());
            foreach (var originalStart in Occurrences(to).Where(d => d + Duration >= from))
            {
                var key = originalStart.ToUniversalTime();
                if (deleted.Contains(key))
                {
                    continue;
                }
                yield return exceptions.TryGetValue(key, out var exception) ? exception : Occurrence(originalStart);
            }
        }

        private Appointment Occurrence(DateTime originalStart)
        {
            var data = (JObject)Data.DeepClone();
            foreach (var name in new[] { "Recurrence", "DeletedOccurrences", "ModifiedOccurrences" })
            {
                data.Remove(name);
            }
            data["Id"] = OccurrenceId(Id.UniqueId, originalStart);
            data["MasterId"] = Id.UniqueId;
            data["Virtual"] = true;
            var occurrence = new Appointment(Service, data);
            occurrence.SetTime("OriginalStart", originalStart);
            occurrence.Start = originalStart;
            occurrence.End = originalStart + Duration;
            return occurrence;
        }

        private OccurrenceInfo Info(DateTime originalStart) => new OccurrenceInfo(new ItemId(OccurrenceId(Id.UniqueId, originalStart)), originalStart, originalStart + Duration, originalStart);
    }

    public sealed class DayOfTheWeekCollection : IEnumerable<DayOfTheWeek>
    {
        private readonly List<DayOfTheWeek> days = new List<DayOfTheWeek>();

        public int Count => days.Count;

        public void Add(DayOfTheWeek dayOfTheWeek)
        {
            if (!days.Contains(dayOfTheWeek))
            {
                days.Add(dayOfTheWeek);
            }
        }

        public IEnumerator<DayOfTheWeek> GetEnumerator() => days.GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    /// <summary>A series' pattern: the dates from StartDate that fit it, up to its end.</summary>
    public abstract class Recurrence
    {
        private int? numberOfOccurrences;
        private DateTime? endDate;

        internal Recurrence(DateTime startDate)
        {
            StartDate = startDate.Date;
        }

        public DateTime StartDate { get; set; }

        public int? NumberOfOccurrences
        {
            get => numberOfOccurrences;
            set
            {
                numberOfOccurrences = value;
                endDate = null;
            }
        }

        public DateTime? EndDate
        {
            get => endDate;
            set
            {
                endDate = value?.Date;
                numberOfOccurrences = null;
            }
        }

        public bool HasEnd => numberOfOccurrences.HasValue || endDate.HasValue;

        internal abstract bool Fits(DateTime date);

        internal IEnumerable<DateTime> Dates()
        {
            var count = 0;
            var last = StartDate.AddYears(100);
            for (var date = StartDate; date <= last; date = date.AddDays(1))
            {
                if ((endDate.HasValue && date > endDate.Value) || (numberOfOccurrences.HasValue && count >= numberOfOccurrences.Value))
                {
                    yield break;
                }
                if (Fits(date))
                {
                    count++;
                    yield return date;
                }
            }
        }

        internal JObject ToJson()
        {
            var json = new JObject { ["Type"] = GetType().Name, ["StartDate"] = StartDate.ToString("yyyy-MM-dd"), ["NumberOfOccurrences"] = numberOfOccurrences, ["EndDate"] = endDate?.ToString("yyyy-MM-dd") };
            Write(json);
            return json;
        }

        internal abstract void Write(JObject json);

        internal static Recurrence FromJson(JObject json)
        {
            var start = DateTime.Parse((string)json["StartDate"]);
            Recurrence recurrence;
            switch ((string)json["Type"])
            {
                case nameof(DailyPattern):
                    recurrence = new DailyPattern(start, (int)json["Interval"]);
                    break;
                case nameof(WeeklyPattern):
                    recurrence = new WeeklyPattern(start, (int)json["Interval"], json["Days"].Select(x => (DayOfTheWeek)(int)x).ToArray());
                    break;
                case nameof(MonthlyPattern):
                    recurrence = new MonthlyPattern(start, (int)json["Interval"], (int)json["DayOfMonth"]);
                    break;
                default:
                    recurrence = new YearlyPattern(start, (Month)(int)json["Month"], (int)json["DayOfMonth"]);
                    break;
            }
            if (json["NumberOfOccurrences"]?.Type == JTokenType.Integer)
            {
                recurrence.NumberOfOccurrences = (int)json["NumberOfOccurrences"];
            }
            else if (json["EndDate"]?.Type == JTokenType.String)
            {
                recurrence.EndDate = DateTime.Parse((string)json["EndDate"]);
            }
            return recurrence;
        }

        public abstract class IntervalPattern : Recurrence
        {
            internal IntervalPattern(DateTime startDate, int interval) : base(startDate)
            {
                if (interval < 1)
                {
                    throw new ArgumentOutOfRangeException(nameof(interval), "The interval must be greater than or equal to 1.");
                }
                Interval = interval;
            }

            public int Interval { get; set; }
        }

        public sealed class DailyPattern : IntervalPattern
        {
            public DailyPattern(DateTime startDate, int interval) : base(startDate, interval)
            {
            }

            internal override bool Fits(DateTime date) => (date - StartDate).Days % Interval == 0;

            internal override void Write(JObject json) => json["Interval"] = Interval;
        }

        public sealed class WeeklyPattern : IntervalPattern
        {
            public WeeklyPattern(DateTime startDate, int interval, params DayOfTheWeek[] daysOfTheWeek) : base(startDate, interval)
            {
                foreach (var day in daysOfTheWeek)
                {
                    DaysOfTheWeek.Add(day);
                }
            }

            public DayOfTheWeekCollection DaysOfTheWeek { get; } = new DayOfTheWeekCollection();

            internal override bool Fits(DateTime date)
            {
                var firstWeek = StartDate.AddDays(-(int)StartDate.DayOfWeek);
                return (date - firstWeek).Days / 7 % Interval == 0 && DaysOfTheWeek.Contains((DayOfTheWeek)(int)date.DayOfWeek);
            }

            internal override void Write(JObject json)
            {
                json["Interval"] = Interval;
                json["Days"] = new JArray(DaysOfTheWeek.Select(d => (int)d));
            }
        }

        public sealed class MonthlyPattern : IntervalPattern
        {
            public MonthlyPattern(DateTime startDate, int interval, int dayOfMonth) : base(startDate, interval)
            {
                DayOfMonth = dayOfMonth;
            }

            public int DayOfMonth { get; set; }

            internal override bool Fits(DateTime date)
            {
                var months = (date.Year - StartDate.Year) * 12 + date.Month - StartDate.Month;
                return months % Interval == 0 && date.Day == Math.Min(DayOfMonth, DateTime.DaysInMonth(date.Year, date.Month));
            }

            internal override void Write(JObject json)
            {
                json["Interval"] = Interval;
                json["DayOfMonth"] = DayOfMonth;
            }
        }

        public sealed class YearlyPattern : Recurrence
        {
            public YearlyPattern(DateTime startDate, Month month, int dayOfMonth) : base(startDate)
            {
                Month = month;
                DayOfMonth = dayOfMonth;
            }

            public Month Month { get; set; }

            public int DayOfMonth { get; set; }

            internal override bool Fits(DateTime date) => date.Month == (int)Month && date.Day == Math.Min(DayOfMonth, DateTime.DaysInMonth(date.Year, date.Month));

            internal override void Write(JObject json)
            {
                json["Month"] = (int)Month;
                json["DayOfMonth"] = DayOfMonth;
            }
        }
    }
}
