/*
 * One time entry: contact, project, assignment and work code ids, billing flags and rate, begin
 * and end times, and hours. TotalHours, BillableHours and ActualTimeSeconds are stored separately;
 * nothing here derives them from each other or from the two DateTimes.
 */
using System;

namespace AlneBex.ServiceModel.Relay.Models.OTAPIModels.TimeCard
{
    public class TimeCardModel
    {
        /// <summary>
        /// Nullable here, unlike ContactExtId in the other models.
        /// </summary>
        public Guid? ContactExtId { get; set; }
        public int ContactId { get; set; }
        public string FileAs { get; set; }
        public int? AssignmentId { get; set; }
        public bool Billable { get; set; }
        public bool Billed { get; set; }
        public double BillableHours { get; set; }
        public double BillableRate { get; set; }
        public int EmployeeId { get; set; }

        public DateTime EndDateTime { get; set; }
        public int Id { get; set; }
        public string Note { get; set; }
        public int? ProjectId { get; set; }

        public DateTime BeginDateTime { get; set; }
        public double TotalHours { get; set; }
        public int ActualTimeSeconds { get; set; }
        public int WorkCodeId { get; set; }
        public DateTime CreatedDate { get; set; }
        public DateTime? ModifiedDate { get; set; }
    }
}
