/*
 * Reads one database's reminder settings and schedule for AutoEngine. LoadIntervals fills
 * Intervals with every interval row that has any reminder enabled. GetFilteredSchedule turns one
 * reminder's offset into a date window and a quarter-hour time window and asks GetEmails or
 * GetTexts for matching items. AddLog records each send in the email log table. sqlCon must be set
 * before any of these run, since each opens its own connection or data context from it.
 */
using LinqLayer;
using System;
using System.Collections.Generic;
using System.Data.Linq;
using System.Data.SqlClient;using System.Linq;

namespace AutoReminderEngine.Classes
{
    public partial class AutoReminder
    {
        public string sqlCon { get; set; }

        /// <summary>
        /// Width in minutes of every time window; with the one-second trim in GetFilteredSchedule,
        /// consecutive windows meet without overlapping.
        /// </summary>
        public const int RUN_INTERVAL = 15;
        public List<AutoReminderInterval> Intervals;
        private bool testing = false;
        /// <summary>
        /// Reused by every GetFilteredSchedule call, which clears and refills it, so the returned
        /// list changes on the next call unless the caller copies it, as AutoEngine does with
        /// AddRange.
        /// </summary>
        private List<ScheduleItem> myItems;

        public void CleanUp()
        {
            Intervals = null;
            myItems = null;
        }
        public AutoReminder(bool testing = false)
        {
            myItems = new List<ScheduleItem>();
            this.testing = testing;
        }
        /// <summary>
        /// Reads the name and product code of the company row with ID 0. If several rows come back
        /// the last one wins, and if none come back both properties stay null.
        /// </summary>
        public CompanyInfo GetInfo(string conOverride = "")
        {
            
            CompanyInfo myInfo = new CompanyInfo();
            using (SqlConnection connection = new SqlConnection(sqlCon))
            {
                string sql = "select fldCompanyName, prodCode From tblMyCompanyInfo as ci left join tblMyCompanyInfo2 as ci2 on ci.fldCompanyID = ci2.fldCompanyID  where ci.fldCompanyID = 0";

                connection.Open();
                SqlCommand com = new SqlCommand(sql, connection);
                SqlDataReader reader = com.ExecuteReader();

                while (reader.Read())
                {
                    myInfo.CompanyName = reader[0].ToString();


                    // CompanyID is filled from prodCode, not from fldCompanyID.
                    myInfo.CompanyID = reader[1].ToString();
                }
                connection.Close();


            }
            return myInfo;
        }

        public void LoadIntervals()
        {
            using (PelriNorDataContext myContext = new PelriNorDataContext(sqlCon))
            {
                // Only intervals with at least one reminder enabled are loaded, and each row is
                // wrapped in an AutoReminderInterval.
                Intervals = myContext.tblAutoReminderIntervals.Where(x => x.fldFirstEnabled == true || x.fldSecondEnabled == true || x.fldThirdEnabled == true || x.fldTextEnabled == true ).Select(x => new AutoReminderInterval(x)).ToList();
            }
        }


        /// <summary>
        /// Inserts one email log row stamped with the present time and commits it at once in its
        /// own data context; callers pass -1 where no schedule, sender or reminder applies.
        /// </summary>
        public void AddLog(int scheduleID, int senderID, int reminderNum, string myMessage, string from, string to)
        {
            tblEmailLog log = new tblEmailLog
            {
                fldScheduleID = scheduleID,
                fldDateSent = DateTime.Now,
                fldSentByEmployeeID = senderID,
                fldAutoReminderNum = reminderNum,
                fldEmailData = myMessage,
                fldEmailFrom = from,
                fldEmailTo = to
            };

            using (PelriNorDataContext myContext = new PelriNorDataContext(sqlCon))
            {
                myContext.tblEmailLogs.InsertOnSubmit(log);
                myContext.SubmitChanges();
            }
        }
        /// <summary>
        /// Builds the window of events due for one reminder. Day and week intervals cover the
        /// whole target day, and month intervals the target days falling to the current day, at
        /// the current quarter hour. Hour intervals cover the day the moved time falls on, with the
        /// time moved forward. Example: at 10:30 with 2 Hour(s), the window is 12:30:00 to
        /// 12:44:59.
        /// </summary>
        public IEnumerable<ScheduleItem> GetFilteredSchedule(int companyID, int eventType, string intervalType, int intervalAmount, DateTime currentDate, int num, bool isEmail = true, string conOverride = "")
        {
            // Splits the input into a date at midnight and a time of day placed on the fixed date
            // 1899-12-30, so the hour shift below can be read back as a whole number of days.
            DateTime currentDay = new DateTime(currentDate.Year, currentDate.Month, currentDate.Day);
            DateTime currentTime = new DateTime(1899, 12, 30, currentDate.Hour, currentDate.Minute, 0);

            DateTime futureDay = MaxDate(currentDay, intervalType, intervalAmount);

            // For day, week and month intervals the window is the whole target day. For example,
            // Day(s) 2 on day D gives D+2 00:00:00 up to one second before MaxDate of D+1, which
            // is D+2 23:59:59.
            if (intervalType != "Hour(s)")
            {
                currentDay = futureDay;
                futureDay = MaxDate(currentDate.Date.AddDays(1), intervalType, intervalAmount).AddSeconds(-1);
            }
            else
            {
                // For hour intervals, going past midnight spills onto the next fixed date. For
                // example, 23:00 plus 2 hours is 01:00 one day later, so dayShift is 1, both dates
                // move to D+1, and the time goes back to 01:00 on the fixed date.
                currentTime = currentTime.AddHours(intervalAmount);
                int dayShift = (currentTime.Date - new DateTime(1899, 12, 30)).Days;
                currentDay = currentDay.AddDays(dayShift);
                futureDay = futureDay.AddDays(dayShift);
                currentTime = currentTime.AddDays(-dayShift);
            }
            // The last second is removed so the next quarter hour's window starts where this one
            // ends without sharing its boundary.
            DateTime futureTime = currentTime.AddMinutes(RUN_INTERVAL).AddSeconds(-1);




            // The shared list is emptied before each query, and the same list object is returned.
            myItems.Clear();


            //Get the first day Events
            if (isEmail)
            {
                myItems.AddRange(GetEmails(companyID, num, eventType, currentDate, currentDay, futureDay, currentTime, futureTime, conOverride));
            }
            else
            {
                myItems.AddRange(GetTexts(companyID, num, eventType, currentDate, currentDay, futureDay, currentTime, futureTime, conOverride));
            }
            return myItems;
        }
        /// <summary>
        /// Adds the interval to a date; Hour(s) and unknown types return the date unchanged. For
        /// Month(s), AddMonths clamps to the last day of the month, and when that changes the day
        /// the result moves one day on: the 31st plus one month into a 30-day month gives the 30th,
        /// then the 1st of the following month.
        /// </summary>
        private DateTime MaxDate(DateTime currentDate, string intervalType, int intervalAmount)
        {
            DateTime futureDay = currentDate;
            switch (intervalType)
            {
                case "Day(s)":
                    futureDay = currentDate.AddDays(intervalAmount);
                    break;
                case "Week(s)":
                    futureDay = currentDate.AddDays(intervalAmount * 7);
                    break;
                case "Month(s)":
                    futureDay = currentDate.AddMonths(intervalAmount);
                    if (futureDay.Day != currentDate.Day) futureDay = futureDay.AddDays(1);
                    break;
                case "Hour(s)":
                    //Do not Use;
                    break;
            }

            return futureDay;
        }
        /// <summary>
        /// Like MaxDate, but it also applies Hour(s), keeps the time of day and makes no month-end
        /// adjustment.
        /// </summary>
        private DateTime MaxTime(DateTime currentDate, string intervalType, int intervalAmount)
        {
            DateTime maxTime = currentDate;
            switch (intervalType)
            {
                case "Hour(s)":
                    maxTime = currentDate.AddHours(intervalAmount);
                    break;
                case "Day(s)":
                    maxTime = currentDate.AddDays(intervalAmount);
                    break;
                case "Week(s)":
                    maxTime = currentDate.AddDays(intervalAmount * 7);
                    break;
                case "Month(s)":
                    maxTime = currentDate.AddMonths(intervalAmount);
                    break;
            }

            return maxTime;
        }

    }
}
