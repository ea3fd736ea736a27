using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using Microsoft.Exchange.WebServices.Data;
using AlroLor.Module.Models;

namespace AlroLor.Module
{
    /// <summary>
    /// Helpers the connection test, the handler and the sync jobs share (the constants are in
    /// Constants.cs).
    /// </summary>
    public static partial class OMXUtility
    {
        /// <summary>Which model an appointment update is given.</summary>
        public enum AppointmentType
        {
            OTAppointmentModel,
            EWSAppointmentModel,
            RepeatAppointmentModel
        }

        /// <summary>Minutes between two runs of one employee's sync job, and of the status check.</summary>
        public static readonly int syncJobIntervalMinutes = 5;

        private static readonly string[] statusMarks = { "(Cancelled)", "(Completed)", "(Confirmed)" };

        /// <summary>
        /// Each folder's unique ID with its path from the top of the mailbox, e.g. "Contacts\Clients";
        /// a parent that is not in the list ends the path.
        /// </summary>
        public static Dictionary<string, string> GenerateEWSPaths(List<Folder> foldersList)
        {
            var byID = foldersList.GroupBy(x => x.Id.UniqueId).ToDictionary(x => x.Key, x => x.First());
            var paths = new Dictionary<string, string>();
            foreach (var folder in byID.Values)
            {
                var names = new List<string> { folder.DisplayName };
                var seen = new HashSet<string> { folder.Id.UniqueId };
                for (var parent = folder.ParentFolderId?.UniqueId; parent != null && byID.ContainsKey(parent) && seen.Add(parent); parent = byID[parent].ParentFolderId?.UniqueId)
                {
                    names.Insert(0, byID[parent].DisplayName);
                }
                paths[folder.Id.UniqueId] = string.Join("\\", names);
            }
            return paths;
        }

        public static bool IsOAuthTokenExpired(DateTime oAuthExpiredDate)
        {
            return oAuthExpiredDate.ToUniversalTime() <= DateTime.UtcNow.AddMinutes(5);
        }

        /// <summary>Compares to the second, as the database and the mail server keep different fractions.</summary>
        public static bool IsDate1Greater(DateTime date1, DateTime date2)
        {
            return ToSecond(date1) > ToSecond(date2);
        }

        private static DateTime ToSecond(DateTime date) => new DateTime(date.Ticks - date.Ticks % TimeSpan.TicksPerSecond, date.Kind);

        /// <summary>The record ID in a link such as "OTApt-42" or "OTRpeatApt-7"; 0 when there is none.</summary>
        public static int GetOTIDFromLinkID(string otLinkID)
        {
            int id;
            return !string.IsNullOrEmpty(otLinkID) && int.TryParse(otLinkID.Substring(otLinkID.LastIndexOf('-') + 1), out id) ? id : 0;
        }

        /// <summary>The database form of a mailbox series' pattern, with no occurrences generated yet.</summary>
        public static RecurrenceModel GetOTRecurrenceModel(EWSAppointmentModel ewsMasterAppointment)
        {
            return ToRecurrenceModel(ewsMasterAppointment.Recurrence, (ewsMasterAppointment.FirstOccurrence?.OriginalStart ?? ewsMasterAppointment.Start).TimeOfDay, (int)ewsMasterAppointment.Duration.TotalMinutes);
        }

        public static bool IsRecurrenceMatch(RecurrenceModel otRecurrenceModel, Recurrence ewsRecurrence, OccurrenceInfo ewsFirstOccurrence, int ewsDuration)
        {
            var ews = ToRecurrenceModel(ewsRecurrence, ewsFirstOccurrence.OriginalStart.TimeOfDay, ewsDuration);
            return otRecurrenceModel.RecurrenceType == ews.RecurrenceType
                && otRecurrenceModel.Interval == ews.Interval
                && otRecurrenceModel.DaysOfWeek.OrderBy(x => x).SequenceEqual(ews.DaysOfWeek.OrderBy(x => x))
                && otRecurrenceModel.DayOfMonth == ews.DayOfMonth
                && otRecurrenceModel.MonthOfYear == ews.MonthOfYear
                && otRecurrenceModel.PatternStart.Date == ews.PatternStart.Date
                && otRecurrenceModel.TimeOfDay == ews.TimeOfDay
                && otRecurrenceModel.Duration == ews.Duration;
        }

        private static RecurrenceModel ToRecurrenceModel(Recurrence recurrence, TimeSpan timeOfDay, int duration)
        {
            var model = new RecurrenceModel { PatternStart = recurrence.StartDate.Date, TimeOfDay = timeOfDay, Duration = duration };
            switch (recurrence)
            {
                case Recurrence.DailyPattern daily:
                    model.RecurrenceType = RecurrenceModel.RecurType.rcDaily;
                    model.Interval = daily.Interval;
                    break;
                case Recurrence.WeeklyPattern weekly:
                    model.RecurrenceType = RecurrenceModel.RecurType.rcWeekly;
                    model.Interval = weekly.Interval;
                    model.DaysOfWeek = weekly.DaysOfTheWeek.Select(x => (DayOfWeek)(int)x).ToList();
                    break;
                case Recurrence.MonthlyPattern monthly:
                    model.RecurrenceType = RecurrenceModel.RecurType.rcMonthly;
                    model.Interval = monthly.Interval;
                    model.DayOfMonth = monthly.DayOfMonth;
                    break;
                case Recurrence.YearlyPattern yearly:
                    model.RecurrenceType = RecurrenceModel.RecurType.rcYearly;
                    model.MonthOfYear = (int)yearly.Month;
                    model.DayOfMonth = yearly.DayOfMonth;
                    break;
            }
            return model;
        }

        /// <summary>The mail-server pattern of a database series, ending after its occurrences.</summary>
        public static Recurrence GetEWSRecurrence(RecurrenceModel model)
        {
            Recurrence recurrence;
            switch (model.RecurrenceType)
            {
                case RecurrenceModel.RecurType.rcDaily:
                    recurrence = new Recurrence.DailyPattern(model.PatternStart, model.Interval);
                    break;
                case RecurrenceModel.RecurType.rcWeekly:
                    recurrence = new Recurrence.WeeklyPattern(model.PatternStart, model.Interval, model.DaysOfWeek.Select(x => (DayOfTheWeek)(int)x).ToArray());
                    break;
                case RecurrenceModel.RecurType.rcMonthly:
                    recurrence = new Recurrence.MonthlyPattern(model.PatternStart, model.Interval, model.DayOfMonth);
                    break;
                default:
                    recurrence = new Recurrence.YearlyPattern(model.PatternStart, (Month)model.MonthOfYear, model.DayOfMonth);
                    break;
            }
            recurrence.NumberOfOccurrences = model.Occurrences;
            return recurrence;
        }

        public static string GetCompanyName(int contactID)
        {
            return LinqLayer.Utility.DLookup("fldCompanyName", "tblContacts", "fldContactID = @p0", new SqlParameter("@p0", contactID)) as string ?? string.Empty;
        }

        /// <summary>The employee's company's contact whose company name or full name is the given name.</summary>
        public static int? FindOTContact(string contactName, EmployeeModel employee)
        {
            if (string.IsNullOrWhiteSpace(contactName))
            {
                return null;
            }
            var id = LinqLayer.Utility.RunScalar("SELECT TOP 1 fldContactID FROM tblContacts WHERE fldCompanyID = @p0 AND (fldCompanyName = @p1 OR fldFirstName + ' ' + fldLastName = @p1) ORDER BY fldContactID",
                new SqlParameter("@p0", employee.CompanyID), new SqlParameter("@p1", contactName.Trim()));
            return id == null || id is DBNull ? (int?)null : Convert.ToInt32(id);
        }

        /// <summary>The company's "(Unspecified)" contact, which takes appointments with no known contact; 0 when it has none.</summary>
        public static int FindUnspecifiedID(int companyID)
        {
            var id = LinqLayer.Utility.RunScalar("SELECT TOP 1 fldContactID FROM tblContacts WHERE fldCompanyID = @p0 AND fldCompanyName = @p1 ORDER BY fldContactID",
                new SqlParameter("@p0", companyID), new SqlParameter("@p1", "(Unspecified)"));
            return id == null || id is DBNull ? 0 : Convert.ToInt32(id);
        }

        /// <summary>The subject an appointment carries in the mailbox: "contact ~ subject", then its status.</summary>
        public static string GetEWSSubject(AppointmentModel appointment)
        {
            var status = appointment.Cancelled ? statusMarks[0] : appointment.Completed ? statusMarks[1] : appointment.Confirmed ? statusMarks[2] : null;
            return string.Format("{0} ~ {1}{2}", GetCompanyName(appointment.ContactID), appointment.DisplayAs, status == null ? string.Empty : " " + status);
        }

        /// <summary>A subject without the status GetEWSSubject adds.</summary>
        public static string StripStatus(string subject)
        {
            subject = (subject ?? string.Empty).TrimEnd();
            foreach (var mark in statusMarks)
            {
                if (subject.EndsWith(mark, StringComparison.OrdinalIgnoreCase))
                {
                    return subject.Substring(0, subject.Length - mark.Length).TrimEnd();
                }
            }
            return subject;
        }

        /// <summary>
        /// SQL for the employee's appointments, own and shared through a multiple-staff group, each
        /// row with the employee as fldScheduleEmployeeID.
        /// </summary>
        public static string GetAppointmentFromSQLString(int employeeID)
        {
            return string.Format(@"
                    select fldScheduleID, fldDisplayAs, fldScheduleBegin, fldScheduleEnd, fldScheduleEmployeeID
                    from tblSchedule
                    where fldScheduleEmployeeID = {0}
                    union all
                    select s.fldScheduleID, s.fldDisplayAs, s.fldScheduleBegin, s.fldScheduleEnd, m.fldStaffID as fldScheduleEmployeeID
                    from tblSchedule s
                    inner join tblScheduleMultipleStaff m on m.fldScheduleMultipleID = s.fldScheduleMultipleID
                    where m.fldStaffID = {0} and isnull( s.fldScheduleEmployeeID, 0 ) <> {0}", employeeID);
        }
    }
}
