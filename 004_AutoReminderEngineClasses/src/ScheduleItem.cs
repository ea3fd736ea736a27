using System;

namespace AutoReminderEngine.Classes
{
    /// <summary>
    /// One reminder due for an appointment: the tblSchedule row, the person reminded (a contact,
    /// dependant or alt contact) and which reminder it is. Built by AutoReminder.GetEmails and
    /// GetTexts, sent by AutoEngine.
    /// </summary>
    public class ScheduleItem
    {
        public int ScheduleID { get; set; }
        public int ContactID { get; set; }
        public int CompanyID { get; set; }
        public int? TypeID { get; set; }
        public DateTime? BeginDate { get; set; }
        public DateTime? BeginTime { get; set; }
        /// <summary>With ReminderContactType (2 contact, 1 dependant, 3 alt contact) as AutoReminderContact.GetContact reads it.</summary>
        public int? ReminderContactID { get; set; }
        public int? ReminderContactType { get; set; }
        public int ReminderNum { get; set; }
        public bool isEmail { get; set; }
        public bool isText { get; set; }
    }
}
