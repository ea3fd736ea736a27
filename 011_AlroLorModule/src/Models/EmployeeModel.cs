using System;
using System.Collections.Generic;
using LinqLayer;

namespace AlroLor.Module.Models
{
    /// <summary>
    /// The Exchange side of one employee, read from LinqLayer's Employee (same property names). The
    /// connection test and the sync jobs change the server URL, token, watermarks, last sync dates
    /// and status here; IEmployeeService.UpdateEmployee writes those back.
    /// </summary>
    public class EmployeeModel
    {
        public int EmployeeID { get; set; }
        public int CompanyID { get; set; }
        public bool Current { get; set; }
        public int ScheduleTypeID { get; set; }

        public string ExchangeServerURL { get; set; }
        public string ExchangeUserLogin { get; set; }
        public string ExchangeUserPassword { get; set; }
        public string ExchangeUserOAuthToken { get; set; }
        public DateTime ExchangeUserOAuthExpirationDate { get; set; }
        public string ExchangeUserUniqueID { get; set; }
        public int ExchangeAuthenticationStatus { get; set; }

        public bool ExchangeContactSyncEnabled { get; set; }
        public string ExchangeContactFolderToSync { get; set; }
        public string ExchangeContactSyncWatermark { get; set; }
        public DateTime ExchangeContactLastSyncDate { get; set; }
        public List<int> ExchangeContactGroupsToSync { get; set; }
        public List<int> ExchangeAccountManagersToSync { get; set; }
        public List<int> ExchangeContactTypesToSync { get; set; }
        public List<int> ExchangeEntityTypesToSync { get; set; }
        public List<int> ExchangeProfessionsToSync { get; set; }
        public List<int> ExchangeOfficesToSync { get; set; }
        public bool ExchangeSyncAlts { get; set; }
        public bool ExchangeSyncDependents { get; set; }
        public bool ExchangeAddContacts { get; set; }
        public bool ExchangeUpdateContacts { get; set; }
        public bool ExchangeDeleteContacts { get; set; }

        public bool ExchangeCalendarSyncEnabled { get; set; }
        public string ExchangeCalendarFolderToSync { get; set; }
        public string ExchangeCalendarSyncWaterMark { get; set; }
        public DateTime ExchangeSyncAppointmentsFromDate { get; set; }
        public DateTime ExchangeAppointmentLastSyncDate { get; set; }
        public bool ExchangeAddAppointments { get; set; }
        public bool ExchangeUpdateAppointments { get; set; }
        public bool ExchangeDeleteAppointments { get; set; }

        public bool ExchangeMailSyncEnabled { get; set; }
        public OMXMailSettings ExchangeMailSettings { get; set; }
        public DateTime ExchangeMailLastSyncDate { get; set; }

        public bool ExchangeTaskSyncEnabled { get; set; }
        public string ExchangeTaskFolderToSync { get; set; }
        public DateTime ExchangeTaskLastSyncDate { get; set; }
    }
}
