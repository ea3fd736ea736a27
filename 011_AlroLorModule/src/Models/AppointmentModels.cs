using System;
using System.Collections.Generic;
using Microsoft.Exchange.WebServices.Data;

namespace AlroLor.Module.Models
{
    /// <summary>
    /// One appointment row of tblSchedules (LinqLayer's Schedule), as the calendar sync compares it
    /// with the mailbox. Duration is in minutes.
    /// </summary>
    public class AppointmentModel
    {
        public int ScheduleID { get; set; }
        public int EmployeeID { get; set; }
        public int ContactID { get; set; }
        public DateTime ScheduleBegin { get; set; }
        public DateTime ScheduleEnd { get; set; }
        public int Duration { get; set; }
        public bool IsAllDay { get; set; }
        public string DisplayAs { get; set; }
        public string Notes { get; set; }
        public bool Confirmed { get; set; }
        public bool Cancelled { get; set; }
        public bool Completed { get; set; }
        public DateTime ModifiedDate { get; set; }
        public int ScheduleRepeatID { get; set; }
        public int ScheduleMultipleID { get; set; }
        public List<int> AssociatedEmployees { get; set; } = new List<int>();

        /// <summary>The link written on the mailbox item: the series' repeat ID for a repeating appointment.</summary>
        public string OTLinkID => ScheduleRepeatID > 0 ? "OTRpeatApt-" + ScheduleRepeatID : "OTApt-" + ScheduleID;

        public override string ToString() => $"{ScheduleID} ({ScheduleBegin:g}, {Duration} min)";
    }

    /// <summary>
    /// The details a repeating series shares (tblScheduleRepeats), taken from its first occurrence.
    /// ModifiedAt is the latest change to any occurrence.
    /// </summary>
    public class RepeatAppointmentModel
    {
        public int RepeatID { get; set; }
        public int EmployeeID { get; set; }
        public int ContactID { get; set; }
        public string DisplayAs { get; set; }
        public string Notes { get; set; }
        public bool IsAllDay { get; set; }
        public int Duration { get; set; }
        public DateTime ModifiedAt { get; set; }

        /// <summary>Marks the master's details as current: they were just taken over, so the series counts as changed now.</summary>
        public void Freeze()
        {
            ModifiedAt = DateTime.Now;
        }
    }

    /// <summary>
    /// A mailbox appointment (single, occurrence, exception or series master). Two models are equal
    /// when they stand for the same mailbox item.
    /// </summary>
    public class EWSAppointmentModel
    {
        public string UniqueID { get; set; }
        public string OTLinkID { get; set; }
        public string Subject { get; set; }
        public string Body { get; set; }
        public string Location { get; set; }
        public DateTime Start { get; set; }
        public DateTime End { get; set; }
        public bool IsAllDayEvent { get; set; }
        public DateTime LastModifiedTime { get; set; }
        public AppointmentType AppointmentType { get; set; }
        public TimeSpan Duration { get; set; }
        public Recurrence Recurrence { get; set; }
        public OccurrenceInfo FirstOccurrence { get; set; }
        public DeletedOccurrenceInfoCollection DeletedOccurrences { get; set; }
        public int NumberOfOccurrences { get; set; }

        public override bool Equals(object obj) => obj is EWSAppointmentModel other && other.UniqueID == UniqueID;

        public override int GetHashCode() => (UniqueID ?? string.Empty).GetHashCode();
    }

    /// <summary>
    /// A changed or deleted occurrence of a mailbox series, by the date it originally fell on.
    /// </summary>
    public class EWSRecurrenceException
    {
        public DateTime OriginalDate { get; set; }
        public bool IsDeleted { get; set; }
        public Appointment Appointment { get; set; }
    }
}
