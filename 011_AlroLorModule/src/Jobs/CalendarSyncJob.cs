using System;
using System.Collections.Generic;
using System.Linq;
using Common.Logging;
using Microsoft.Exchange.WebServices.Data;
using AlneBex.Client.Transport;
using AlneBex.Jobs;
using AlneBex.ServiceModel.Transport;
using AlneBex.ServiceModel.Transport.OMX.ToClient;
using AlroLor.Module.EWS_Modules;
using AlroLor.Module.Models;
using AlroLor.Module.Services;

namespace AlroLor.Module.Jobs
{
    /// <summary>
    /// Keeps the employee's appointments and the mailbox calendar in step through
    /// ExchangeCalendarModule. A pass takes the mailbox's changes since the last watermark first,
    /// then pushes the database's changes (linked mailbox appointments whose appointment is gone
    /// are handled as orphans), takes the events of its own pushes, then saves the watermark and
    /// the sync time; the desktops refresh the employee's appointments when anything came in.
    /// </summary>
    public class CalendarSyncJob : EmployeeSyncJob
    {
        private static readonly EventType[] eventTypes = { EventType.Created, EventType.Modified, EventType.Moved };
        private readonly IExchangeCalendarModule _calendarModule;
        private readonly ITransportListener _transportListener;

        public CalendarSyncJob(ILoggerFactoryAdapter loggerFactory, Func<IJob> jobFactory, int employeeID, IEmployeeService employeeService,
            IExchangeServiceManagement exchangeServiceManagement, IExchangeCalendarModule calendarModule, ITransportListener transportListener)
            : base(loggerFactory, jobFactory, "CalendarSyncJob", employeeID, employeeService, exchangeServiceManagement)
        {
            _calendarModule = calendarModule;
            _transportListener = transportListener;
        }

        protected override void Run()
        {
            var started = DateTime.Now;
            var exchangeService = Connect(out var employee);
            if (exchangeService == null)
            {
                return;
            }
            var folder = string.IsNullOrEmpty(employee.ExchangeCalendarFolderToSync) ? new FolderId(WellKnownFolderName.Calendar) : new FolderId(employee.ExchangeCalendarFolderToSync);
            var syncFrom = employee.ExchangeSyncAppointmentsFromDate > OMXUtility.nullDate ? employee.ExchangeSyncAppointmentsFromDate.Date : started.Date;
            var processed = new List<string>();
            var deleted = new List<int>();

            _calendarModule.GetSyncedAndUnsyncedAppointments(exchangeService, folder, employee, syncFrom, out _, out _, out _, out _);
            var subscription = _calendarModule.CreateCalendarSyncPullSubscription(exchangeService, folder, employee, syncFrom, eventTypes, ref processed, ref deleted);
            _calendarModule.ProcessCalendarSubscriptionEvents(subscription, employee, exchangeService, folder, ref processed, ref deleted);

            _calendarModule.GetSyncedAndUnsyncedAppointments(exchangeService, folder, employee, syncFrom,
                out var syncedEWSAppointments, out var orphanEWSAppointments, out var syncedOTAppointments, out var unsyncedOTAppointments);
            _calendarModule.UpdateSyncedEWSAppointments(exchangeService, folder, syncedEWSAppointments, syncedOTAppointments);
            var before = _calendarModule.GetAppointmentIDsToUpdate(employee, syncFrom);
            _calendarModule.SyncOTAppointmentsToEWS(exchangeService, employee, folder, orphanEWSAppointments.Concat(syncedEWSAppointments).ToList(), unsyncedOTAppointments);
            // The pushes come back as mailbox events: taken now, while the database still matches them,
            // and not again from the watermark saved after them.
            _calendarModule.ProcessCalendarSubscriptionEvents(subscription, employee, exchangeService, folder, ref processed, ref deleted);

            employee.ExchangeCalendarSyncWaterMark = subscription.Watermark;
            employee.ExchangeAppointmentLastSyncDate = started;
            _employeeService.UpdateEmployee(employee);

            var changed = _calendarModule.GetAppointmentIDsToUpdate(employee, syncFrom);
            if (processed.Any() || deleted.Any() || changed.Except(before).Any())
            {
                _transportListener.EnqueueMessage(new TransportMessage<RefreshOTCalendarMessage>
                {
                    To = TransportClientType.OutlookTime,
                    Message = new RefreshOTCalendarMessage { appointmentsToRefresh = changed.Union(deleted).ToList() },
                });
            }
            _logger.Trace(string.Format("[OMX] [{0}] Calendar sync done.", _syncJobName));
        }
    }
}
