using System.Collections.Generic;
using System.Linq;
using AlroLor.Module.Models;

namespace AlroLor.Module.Services
{
    /// <summary>
    /// Finds each series' pattern from its appointments (the database keeps no pattern). A series
    /// with two appointments on one day or a negative duration gets none.
    /// </summary>
    public class RecurrenceEngine : IRecurrenceEngine
    {
        public Dictionary<int, RepeatingGroup> GetRepeatingGroups(List<AppointmentModel> repeatingAppointments)
        {
            var groups = new Dictionary<int, RepeatingGroup>();
            foreach (var series in repeatingAppointments.GroupBy(x => x.ScheduleRepeatID))
            {
                var events = series.ToList();
                var valid = events.GroupBy(x => x.ScheduleBegin.Date).All(x => x.Count() == 1) && events.All(x => x.Duration >= 0);
                groups[series.Key] = new RepeatingGroup(events, valid ? RecurrenceModel.FromEvents(events) : null);
            }
            return groups;
        }
    }
}
