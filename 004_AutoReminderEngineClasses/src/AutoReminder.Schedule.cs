using LinqLayer;
using System;
using System.Collections.Generic;
using System.Linq;

namespace AutoReminderEngine.Classes
{
    public partial class AutoReminder
    {
        private const int ReminderContact = 2;
        private const int ReminderDependant = 1;
        private const int ReminderAltContact = 3;

        /// <summary>
        /// Appointments of this event type for the company's contacts whose date lies in
        /// currentDay..futureDay and whose begin time (on the 1899-12-30 base date) lies in
        /// currentTime..futureTime, not cancelled, for contacts that allow auto reminder emails.
        /// </summary>
        private IEnumerable<ScheduleItem> GetEmails(int companyID, int num, int eventType, DateTime currentDate, DateTime currentDay, DateTime futureDay, DateTime currentTime, DateTime futureTime, string conOverride)
        {
            return GetDue(companyID, num, eventType, currentDay, futureDay, currentTime, futureTime, conOverride, true);
        }

        /// <summary>
        /// As GetEmails, for contacts whose auto reminder text setting is on.
        /// </summary>
        private IEnumerable<ScheduleItem> GetTexts(int companyID, int num, int eventType, DateTime currentDate, DateTime currentDay, DateTime futureDay, DateTime currentTime, DateTime futureTime, string conOverride)
        {
            return GetDue(companyID, num, eventType, currentDay, futureDay, currentTime, futureTime, conOverride, false);
        }

        private List<ScheduleItem> GetDue(int companyID, int num, int eventType, DateTime currentDay, DateTime futureDay, DateTime currentTime, DateTime futureTime, string conOverride, bool isEmail)
        {
            using (PelriNorDataContext myContext = new PelriNorDataContext(string.IsNullOrEmpty(conOverride) ? sqlCon : conOverride))
            {
                var due = (from s in myContext.tblSchedules
                           join c in myContext.tblContacts on s.fldScheduleContactID equals c.fldContactID
                           join ci in myContext.ContactInformations on c.fldContactID equals ci.ContactID into infos
                           from ci in infos.DefaultIfEmpty()
                           where s.fldScheduleTypeID == eventType && c.fldCompanyID == companyID
                              && s.fldScheduleDate >= currentDay && s.fldScheduleDate <= futureDay
                              && s.fldScheduleBeginTime >= currentTime && s.fldScheduleBeginTime <= futureTime
                              && (s.fldScheduleCancelled ?? false) == false
                           select new { s.fldScheduleID, c.fldContactID, s.fldScheduleTypeID, s.fldScheduleDate, s.fldScheduleBeginTime, s.fldContactName, AllowEmails = ci.fldAllowAutoreminderEmails, TextSetting = ci.fldAutoreminderTextSetting }).ToList();

                List<ScheduleItem> items = new List<ScheduleItem>();
                foreach (var row in due.Where(x => isEmail ? x.AllowEmails == true : IsOn(x.TextSetting)))
                {
                    ScheduleItem item = new ScheduleItem
                    {
                        ScheduleID = row.fldScheduleID,
                        ContactID = row.fldContactID,
                        CompanyID = companyID,
                        TypeID = row.fldScheduleTypeID,
                        BeginDate = row.fldScheduleDate,
                        BeginTime = row.fldScheduleBeginTime,
                        ReminderContactID = row.fldContactID,
                        ReminderContactType = ReminderContact,
                        ReminderNum = num,
                        isEmail = isEmail,
                        isText = !isEmail
                    };
                    FindReminderContact(myContext, item, (row.fldContactName ?? "").Trim());
                    items.Add(item);
                }
                return items;
            }
        }

        /// <summary>
        /// The name on the appointment picks the person reminded: an alt contact of that name
        /// first, then a dependant, else the contact itself.
        /// </summary>
        private static void FindReminderContact(PelriNorDataContext myContext, ScheduleItem item, string contactName)
        {
            int? contactID = item.ContactID;
            int? altID = myContext.tblAltContacts.Where(x => x.fldContactID == contactID).AsEnumerable()
                .Where(x => FullName(x.fldFirstName, x.fldLastName) == contactName).Select(x => (int?)x.fldAltContactID).FirstOrDefault();
            int? dependantID = myContext.tblFamilyInfos.Where(x => x.fldContactID == contactID).AsEnumerable()
                .Where(x => FullName(x.fldFirstName, x.fldLastName) == contactName).Select(x => (int?)x.fldFamilyInfoID).FirstOrDefault();
            if (altID.HasValue)
            {
                item.ReminderContactID = altID;
                item.ReminderContactType = ReminderAltContact;
            }
            else if (dependantID.HasValue)
            {
                item.ReminderContactID = dependantID;
                item.ReminderContactType = ReminderDependant;
            }
        }

        private static string FullName(string firstName, string lastName)
        {
            return (firstName ?? "").Trim() + " " + (lastName ?? "").Trim();
        }

        /// <summary>
        /// The text setting read as LinqLayer reads it (a Boolean conversion): "True", or a number
        /// other than 0, is on.
        /// </summary>
        private static bool IsOn(string setting)
        {
            bool on;
            double number;
            if (bool.TryParse(setting, out on)) return on;
            return double.TryParse(setting, out number) && number != 0;
        }
    }
}
