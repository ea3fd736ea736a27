using System.Collections.Generic;
using System.Linq;

namespace AlroLor.Module.Models
{
    /// <summary>
    /// The appointments of one repeating series with its recurrence model and master (the details
    /// they share). The model is null when no rule could be found for the appointments.
    /// </summary>
    public class RepeatingGroup
    {
        public RepeatingGroup(RecurrenceModel recurrenceModel) : this(recurrenceModel.Events.ToList(), recurrenceModel)
        {
        }

        public RepeatingGroup(List<AppointmentModel> events, RecurrenceModel recurrenceModel)
        {
            Events = events.OrderBy(x => x.ScheduleBegin).ToList();
            RecurrenceModel = recurrenceModel;
            var first = Events.FirstOrDefault() ?? new AppointmentModel();
            Master = new RepeatAppointmentModel
            {
                RepeatID = first.ScheduleRepeatID,
                EmployeeID = first.EmployeeID,
                ContactID = first.ContactID,
                DisplayAs = first.DisplayAs,
                Notes = first.Notes,
                IsAllDay = first.IsAllDay,
                Duration = first.Duration,
                ModifiedAt = Events.Any() ? Events.Max(x => x.ModifiedDate) : OMXUtility.nullDate,
            };
        }

        public List<AppointmentModel> Events { get; private set; }

        public RecurrenceModel RecurrenceModel { get; private set; }

        public RepeatAppointmentModel Master { get; }

        /// <summary>Gives a group whose rule was lost the model rebuilt over its appointments.</summary>
        public void SetModel(RecurrenceModel recurrenceModel)
        {
            RecurrenceModel = recurrenceModel;
        }

        /// <summary>Replaces the model after its rule changed; the group keeps the appointments the new rule holds.</summary>
        public void UpdateModel(RecurrenceModel recurrenceModel)
        {
            RecurrenceModel = recurrenceModel;
            Events = recurrenceModel.Events.ToList();
        }
    }
}
