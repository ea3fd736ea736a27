using System;
using System.Collections.Generic;
using Microsoft.Exchange.WebServices.Data;
using AlroLor.Module.Models;

namespace AlroLor.Module.EWS_Modules
{
    /// <summary>
    /// One calendar sync pass is GetSyncedAndUnsyncedAppointments first (it rebuilds the repeating
    /// groups the other calls use), then the pushes to the mailbox and the pull of its events.
    /// </summary>
    public interface IExchangeCalendarModule
    {
        PullSubscription CreateCalendarSyncPullSubscription(ExchangeService exchangeService, FolderId calendarFolderToSync, EmployeeModel employee,
            DateTime syncAppointmentsFrom, EventType[] eventTypes, ref List<string> processedEWSAppointmentUniqueIDs, ref List<int> deletedIDs);

        void ProcessCalendarSubscriptionEvents(PullSubscription calendarSyncSubscription, EmployeeModel employee, ExchangeService exchangeService, FolderId calendarFolderToSync,
            ref List<string> processedEWSAppointmentUniqueIDs, ref List<int> deletedIDs);

        List<ItemEvent> GetCalendarSubscriptionEvents(PullSubscription calendarSyncSubscription);

        void SyncOTAppointmentsToEWS(ExchangeService exchangeService, EmployeeModel employee, FolderId calendarFolderToSync,
            List<EWSAppointmentModel> orphanEWSAppointments, List<AppointmentModel> unsyncedOTAppointments);

        void UpdateSyncedEWSAppointments(ExchangeService exchangeService, FolderId calendarFolderToSync,
            List<EWSAppointmentModel> unProcessedSyncedExchangeAppointments, List<AppointmentModel> syncedOTAppointments);

        void GetSyncedAndUnsyncedAppointments(ExchangeService exchangeService, FolderId calendarFolderToSync, EmployeeModel employee, DateTime syncAppointmentsFrom,
            out List<EWSAppointmentModel> syncedEWSAppointments, out List<EWSAppointmentModel> orphanEWSAppointments, out List<AppointmentModel> syncedOTAppointments,
            out List<AppointmentModel> unsyncedOTAppointments);

        List<int> GetAppointmentIDsToUpdate(EmployeeModel employee, DateTime syncAppointmentsFrom);
    }
}
