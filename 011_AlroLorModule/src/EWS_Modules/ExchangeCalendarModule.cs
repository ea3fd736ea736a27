/*
 * Keeps an employee's Exchange calendar and the OT appointment store in step in both directions.
 * Exchange changes come in either as pull-subscription events (Created, Modified, Moved) or, when
 * the stored watermark can't be used, as a catch-up query on last-modified time; each becomes an
 * add, update or delete on the OT side. The outgoing direction starts with
 * GetSyncedAndUnsyncedAppointments, which splits both sides by the link IDs stamped on Exchange
 * items and rebuilds the repeating-group map; SyncOTAppointmentsToEWS and
 * UpdateSyncedEWSAppointments then push OT changes out. Both directions share the _repeatingGroups
 * map and the _processed list, so a series handled once in a pass is skipped by later checks.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using AutoMapper;
using Common.Logging;
using Microsoft.Exchange.WebServices.Data;
using AlroLor.Module.Data_Classes;
using AlroLor.Module.Models;
using AlroLor.Module.Services;
using AlroLor.Module.Utilities;

namespace AlroLor.Module.EWS_Modules {
    /// <summary>
    /// State carried between calls lives in the two collections below.
    /// GetSyncedAndUnsyncedAppointments should run first in a pass, because the OT-to-Exchange
    /// methods index into _repeatingGroups by repeat ID.
    /// </summary>
    public class ExchangeCalendarModule : IExchangeCalendarModule {
        private readonly IMapper _mapper;
        private readonly ILog _logger;
        private readonly IAppointmentService _appointmentService;
        private readonly IEWSService _ewsService;
        private readonly IRecurrenceEngine _recurrenceEngine;
        /// <summary>
        /// Maps a schedule repeat ID to its RepeatingGroup. GetSyncedAndUnsyncedAppointments
        /// replaces it wholesale, and CreateOTRepeatingGroup adds to it when a series is imported.
        /// Reading it with the indexer throws KeyNotFoundException for an unknown repeat ID; the
        /// per-item catch blocks log that and move on.
        /// </summary>
        private Dictionary<int, RepeatingGroup> _repeatingGroups = new Dictionary<int, RepeatingGroup>();
        /// <summary>
        /// Groups already handled in the current pass. Membership is tested with Contains, so only
        /// presence matters and duplicate entries are harmless. GetSyncedAndUnsyncedAppointments
        /// clears it.
        /// </summary>
        private List<RepeatingGroup> _processed = new List<RepeatingGroup>();

        public ExchangeCalendarModule(IMapper mapper, ILoggerFactoryAdapter loggerFactory,
            IAppointmentService appointmenttService, IEWSService ewsService, IRecurrenceEngine recurrenceEngine) {
            _mapper = mapper;
            // The logger is named after the runtime type, so a subclass logs under its own name.
            _logger = loggerFactory.GetLogger(GetType());
            _appointmentService = appointmenttService;
            _ewsService = ewsService;
            _recurrenceEngine = recurrenceEngine;
        }

        /// <summary>
        /// First tries to resume from the employee's stored watermark. If that throws, it clears
        /// the watermark and runs the catch-up import, which fills the two ref lists, then creates
        /// a subscription without a watermark. If the first call returns null without throwing, a
        /// subscription without a watermark is also created, but no catch-up runs. An exception
        /// from that second CreatePullSubscription call is not caught and reaches the caller.
        /// </summary>
        public PullSubscription CreateCalendarSyncPullSubscription(ExchangeService exchangeService, FolderId calendarFolderToSync, EmployeeModel employee,
            DateTime syncAppointmentsFrom, EventType[] eventTypes, ref List<string> processedEWSAppointmentUniqueIDs, ref List<int> deletedIDs) {
            _logger.Trace("[OMX] [Calendar Module] Creating calendar pull subscription.");
            PullSubscription calendarSyncSubscription = null;

            try {
                calendarSyncSubscription = _ewsService.CreatePullSubscription(exchangeService,
                    new List<FolderId> { calendarFolderToSync }, employee.ExchangeCalendarSyncWaterMark, eventTypes);
            } catch (Exception ex) {
                // This clears the calendar watermark passed above, and the log line reports the
                // calendar sync date.
                employee.ExchangeCalendarSyncWaterMark = string.Empty;
                _logger.Debug($"[OMX] [Calendar Module] Failed to create pull subscription with current watermark for employee with id = {employee.EmployeeID}. Watermark has been reset. Getting appointments since {employee.ExchangeAppointmentLastSyncDate}.", ex);
                // The catch-up adds the IDs of imported and deleted items to the ref lists before
                // any subscription event is processed.
                ImportAppointmentsSinceLastSync(employee, syncAppointmentsFrom, exchangeService, calendarFolderToSync, ref processedEWSAppointmentUniqueIDs, ref deletedIDs);
            }

            // Reached after a failed attempt and also when the service returned null.
            if (calendarSyncSubscription == null) {
                calendarSyncSubscription = _ewsService.CreatePullSubscription(exchangeService,
                    new List<FolderId> { calendarFolderToSync }, string.Empty, eventTypes);
            }

            return calendarSyncSubscription;
        }

        /// <summary>
        /// Event processing is skipped entirely when the subscription reports nothing. The ref
        /// lists keep growing across calls because they are appended to, never reset, here.
        /// </summary>
        public void ProcessCalendarSubscriptionEvents(PullSubscription calendarSyncSubscription, EmployeeModel employee, ExchangeService exchangeService, FolderId calendarFolderToSync, ref List<string> processedEWSAppointmentUniqueIDs, ref List<int> deletedIDs) {
            var eventItems = GetCalendarSubscriptionEvents(calendarSyncSubscription);
            if (eventItems.Any()) {
                _logger.Trace("[Calendar Module] Processing events from Exchange.");
                ProcessCalendarEvents(eventItems, employee, exchangeService, calendarFolderToSync, ref processedEWSAppointmentUniqueIDs, ref deletedIDs);
            }
        }

        public List<ItemEvent> GetCalendarSubscriptionEvents(PullSubscription calendarSyncSubscription) {
            _logger.Trace("[Calendar Module] Getting events from Exchange.");
            return _ewsService.GetSubscriptionEvents(calendarSyncSubscription);
        }

        /// <summary>
        /// Each event runs inside its own try, so one failure only raises failedCount and the loop
        /// goes on. Only Created, Modified and Moved are handled; any other event type has no case
        /// and is ignored. The Created and Modified branches don't check the employee's add or
        /// update flags, while the Moved branch does.
        /// </summary>
        private void ProcessCalendarEvents(List<ItemEvent> eventItems, EmployeeModel employee, ExchangeService exchangeService, FolderId calendarFolderToSync, ref List<string> processedEWSAppointmentUniqueIDs, ref List<int> deletedIDs) {
            var failedCount = 0;
            foreach (var itemEvent in eventItems) {
                // Events already covered by the last sync are skipped. For example, with a last
                // sync time of 09:00, an event stamped 09:00 is skipped and one stamped 09:01 is
                // processed.
                if (itemEvent.TimeStamp <= employee.ExchangeAppointmentLastSyncDate) {
                    continue;
                }
                try {
                    switch (itemEvent.EventType) {
                        case EventType.Created: {
                            _logger.Trace("[Calendar Module] Created event detected. About to add EWS appointment to OT.");
                            AddAppointmentToOT(itemEvent.ItemId.UniqueId, exchangeService, employee, ref processedEWSAppointmentUniqueIDs);
                            break;
                        }
                        case EventType.Modified: {
                            _logger.Trace("[Calendar Module] Modified event detected. About to update linked OT appointment.");
                            UpdateOTAppointment(itemEvent.ItemId.UniqueId, employee, itemEvent.TimeStamp, exchangeService, ref processedEWSAppointmentUniqueIDs);
                            break;
                        }
                        case EventType.Moved: {
                            // A move into the synced folder counts as an add and a move out of it
                            // as a delete. The add test comes first. If the matching flag is off,
                            // the move is ignored.
                            if (employee.ExchangeAddAppointments && itemEvent.ParentFolderId.UniqueId.Equals(calendarFolderToSync.UniqueId)) {
                                _logger.Trace("[Calendar Module] Created event detected. About to add EWS appointment to OT.");
                                AddAppointmentToOT(itemEvent.ItemId.UniqueId, exchangeService, employee, ref processedEWSAppointmentUniqueIDs);
                            } else if (employee.ExchangeDeleteAppointments && itemEvent.OldParentFolderId.UniqueId.Equals(calendarFolderToSync.UniqueId)) {
                                _logger.Trace("[Calendar Module] Deleted event detected. About to remove linked OT appointment.");
                                DeleteOTAppointment(itemEvent.ItemId.UniqueId, itemEvent.TimeStamp, exchangeService, ref deletedIDs);
                            }
                            break;
                        }
                    }
                } catch (Exception ex) {
                    // For a move out of the synced folder, the log reports the old item ID;
                    // otherwise it reports the current ID.
                    _logger.Debug($"[OMX] [Calendar Module] Failed to process Exchange Appointment with unique id = {(itemEvent.EventType == EventType.Moved && itemEvent.OldParentFolderId.Equals(calendarFolderToSync) ? itemEvent.OldItemId.UniqueId : itemEvent.ItemId.UniqueId)}", ex);
                    failedCount++;
                }
            }

            // The total is the size of both shared lists, so it also counts IDs added before this
            // call, such as those from a catch-up import.
            var totalCount = processedEWSAppointmentUniqueIDs.Count() + deletedIDs.Count();
            _logger.Trace($"[OMX] [Calendar Module] Processed {totalCount.ToString()} Exchange appointment(s). Failed to process {failedCount.ToString()} Exchange appointment(s)");
        }

        /// <summary>
        /// Runs two independent phases gated by the employee's flags: adds and updates read from
        /// the synced folder, and deletions read from Deleted Items. A failed query counts as one
        /// failure. A failure on a single item is only logged and isn't added to failedCount.
        /// totalCount is the number of items fetched.
        /// </summary>
        private void ImportAppointmentsSinceLastSync(EmployeeModel employee, DateTime syncAppointmentsFrom, ExchangeService exchangeService, FolderId calendarFolderToSync, ref List<string> processedEWSAppointmentUniqueIDs, ref List<int> deletedIDs) {
            // The nullDate sentinel means the employee has never synced, so there is no last-sync
            // bound to query from.
            if (employee.ExchangeAppointmentLastSyncDate == OMXUtility.nullDate) {
                _logger.Trace("[OMX] [Calendar Module] Last successful calendar sync date is null. Nothing to catch up on.");
                return;
            }

            var totalCount = 0;
            var failedCount = 0;
            if (employee.ExchangeAddAppointments || employee.ExchangeUpdateAppointments) {
                _logger.Trace("[OMX] [Calendar Module] Getting all appointments from Exchange whose last modified time is greater than the last successful sync date.");

                try {
                    var syncAppointmentsFromFilter = new SearchFilter.IsGreaterThanOrEqualTo(ItemSchema.LastModifiedTime, syncAppointmentsFrom);
                    var lastSyncAppointmentsFromFilter = new SearchFilter.IsGreaterThanOrEqualTo(ItemSchema.LastModifiedTime, employee.ExchangeAppointmentLastSyncDate);
                    // Combining two lower bounds with And makes the later date the real bound. For
                    // example, with syncAppointmentsFrom at 08:00 and a last sync at 10:00, only
                    // items modified at or after 10:00 are returned.
                    var searchFilters = new SearchFilter.SearchFilterCollection(LogicalOperator.And, syncAppointmentsFromFilter, lastSyncAppointmentsFromFilter);
                    var ewsAppointments = _ewsService.GetEWSAppointments(exchangeService, calendarFolderToSync, searchFilters);
                    totalCount += ewsAppointments.Count();

                    foreach (var ewsAppointment in ewsAppointments) {
                        try {
                            // The link ID on the Exchange item decides between update and add. A
                            // linked item with updates off, or an unlinked item with adds off, is
                            // left alone.
                            var linkedOTAppointment = FindOTAppointmentMatchWithExternalID(ewsAppointment.OTLinkID);
                            if (linkedOTAppointment != null && employee.ExchangeUpdateAppointments) {
                                UpdateOTAppointment(ewsAppointment.UniqueID, employee, ewsAppointment.LastModifiedTime, exchangeService, ref processedEWSAppointmentUniqueIDs);
                            } else if (linkedOTAppointment == null && employee.ExchangeAddAppointments) {
                                AddAppointmentToOT(ewsAppointment.UniqueID, exchangeService, employee, ref processedEWSAppointmentUniqueIDs);
                            }
                        } catch (Exception ex) {
                            _logger.Debug($"[Calendar Module] Failed to import EWS appointment with ID: {ewsAppointment.UniqueID} to OT.", ex);
                        }
                    }
                } catch (Exception ex) {
                    _logger.Debug("[OMX] [Calendar Module] Failed to get appointment items since last sync.", ex);
                    failedCount++;
                }
            }

            if (employee.ExchangeDeleteAppointments == true) {
                _logger.Trace("[OMX] [Calendar Module] Getting all deleted appointments from Exchange whose last modified time is greater than the last successful sync date.");

                try {
                    var lastSyncAppointmentsFromFilter = new SearchFilter.IsGreaterThanOrEqualTo(ItemSchema.LastModifiedTime, employee.ExchangeAppointmentLastSyncDate);
                    // Deleted items are read from the well-known Deleted Items folder, not the
                    // synced calendar folder, and are filtered only by the last sync date.
                    var ewsAppointments = _ewsService.GetEWSAppointments(exchangeService, WellKnownFolderName.DeletedItems, lastSyncAppointmentsFromFilter);
                    totalCount += ewsAppointments.Count();

                    foreach (var ewsAppointment in ewsAppointments) {
                        try {
                            DeleteOTAppointment(ewsAppointment.UniqueID, ewsAppointment.LastModifiedTime, exchangeService, ref deletedIDs);
                        } catch (Exception ex) {
                            _logger.Debug($"[Calendar Module] Failed to delete matching OT appointment for EWS appointment with ID: {ewsAppointment.UniqueID}.", ex);
                        }
                    }
                } catch (Exception ex) {
                    _logger.Debug("[OMX] [Calendar Module] Failed to get deleted contact items since last sync.", ex);
                    failedCount++;
                }
            }

            _logger.Trace($"[OMX] [Calendar Module] Import appointments since last sync completed. Failed to process {failedCount.ToString()} Exchange appointments(s) out of {totalCount.ToString()} Exchange appointment(s)");
        }

        #region Synced and unsynced appointments

        /// <summary>
        /// For each OT appointment with no link, looks for an unlinked Exchange appointment with
        /// the same content. With no match, the OT appointment is created in Exchange, as a whole
        /// series if it repeats. With a match, the newer side wins. Matched Exchange items are
        /// removed from the caller's orphan list, and whatever is left goes to ProcessEWSOrphans.
        /// The orphan list is therefore changed in place.
        /// </summary>
        public void SyncOTAppointmentsToEWS(ExchangeService exchangeService, EmployeeModel employee, 
            FolderId calendarFolderToSync, List<EWSAppointmentModel> orphanEWSAppointments, 
            List<AppointmentModel> unsyncedOTAppointments) {
            foreach (var otAppointment in unsyncedOTAppointments) {
                try {
                    bool isRepeatingOTAppointment = IsOTAppointmentRepeating(otAppointment);
                    // Once a series has been created or updated, its other occurrences in the list
                    // are skipped.
                    if (isRepeatingOTAppointment && IsRepeatingOTAppointmentProcessed(otAppointment)) {
                        _logger.Trace($"[OMX] [Calendar Module] The OT repeat series with repeat ID = {otAppointment.ScheduleRepeatID} has already been processed. Skipping.");
                        continue;
                    }

                    EWSAppointmentModel ewsAppointment = FindEWSAppointmentMatch(otAppointment, orphanEWSAppointments, employee);
                    if (ewsAppointment == null) {
                        _logger.Trace("[OMX] [Calendar Module] No EWS match found, importing OT appointment to EWS.");
                        if (isRepeatingOTAppointment) {
                            _logger.Trace("[OMX] [Calendar Module] The OT appointment is part of a repeating series.");
                            // The group is marked processed before the Exchange call, so if
                            // creation throws, the series stays marked and its remaining
                            // occurrences are still skipped in this pass.
                            _processed.Add(_repeatingGroups[otAppointment.ScheduleRepeatID]);
                            _ewsService.CreateNewEWSAppointmentSeries(exchangeService, calendarFolderToSync, _repeatingGroups[otAppointment.ScheduleRepeatID]);
                        } else {
                            _logger.Trace("[OMX] [Calendar Module] The OT appointment is a single appointment.");
                            _ewsService.CreateNewEWSAppointment(exchangeService, calendarFolderToSync, otAppointment, OMXUtility.AppointmentType.OTAppointmentModel);
                        }
                    } else {
                        _logger.Trace("[OMX] [Calendar Module] The OT appointment was found to match to an appointment in EWS.");
                        // When the two dates don't make OT newer (by IsDate1Greater), the Exchange
                        // side is taken, but only if updates are enabled.
                        var otIsNewer = OMXUtility.IsDate1Greater(otAppointment.ModifiedDate, ewsAppointment.LastModifiedTime);
                        if (otIsNewer) {
                            _logger.Trace("[OMX] [Calendar Module] The OT appointment has the latest changes.");
                            // A repeating OT appointment matched to a single Exchange item goes
                            // through the single-update path and changes only that item.
                            if (isRepeatingOTAppointment && ewsAppointment.AppointmentType != AppointmentType.Single) {
                                _logger.Trace("[OMX] [Calendar Module] The OT appointment is part of a repeating series. Will update the matching EWS repeating series.");
                                _processed.Add(_repeatingGroups[otAppointment.ScheduleRepeatID]);
                                _ewsService.UpdateEWSAppointmentSeries(exchangeService, calendarFolderToSync, _repeatingGroups[otAppointment.ScheduleRepeatID], ewsAppointment.UniqueID);
                            } else {
                                _logger.Trace("[OMX] [Calendar Module] The OT appointment is a single appointment. Will update the matching EWS appointment.");
                                _ewsService.UpdateEWSAppointment(exchangeService, calendarFolderToSync, ewsAppointment.UniqueID, otAppointment);
                            }
                        } else if (employee.ExchangeUpdateAppointments && !otIsNewer) { // last modified time only matters when appointment syncing is in both ways.
                            _logger.Trace("[OMX] [Calendar Module] The matching EWS appointment has the latest changes. Will update the OT appointment.");
                            // The link ID is written to the Exchange item before the OT record is
                            // overwritten, so the pair is recognised as synced from now on.
                            _ewsService.SetEWSAppointmentOTLinkID(exchangeService, ewsAppointment.UniqueID, otAppointment.OTLinkID);
                            _appointmentService.UpdateAppointment(otAppointment.ScheduleID, ewsAppointment, OMXUtility.AppointmentType.EWSAppointmentModel);
                        }

                        // The match is removed even when neither side changed. This stops later OT
                        // appointments from pairing with it and keeps ProcessEWSOrphans from
                        // treating it as an orphan.
                        orphanEWSAppointments.Remove(ewsAppointment);
                    }
                } catch (Exception ex) {
                    _logger.Debug($"[Calendar Module] Failed to sync OT appointment with ID: {otAppointment.ScheduleID} to Exchange.", ex);
                }
            }

            // Only Exchange items that no OT appointment claimed are left here.
            if (orphanEWSAppointments.Any()) {
                _logger.Trace("[Task Module] Orphans found. Processing EWS orphans.");
                ProcessEWSOrphans(exchangeService, employee, orphanEWSAppointments);
            }
        }

        /// <summary>
        /// Exchange items that carry a link ID are deleted from Exchange. Items with no link ID are
        /// imported into OT, but only when the employee allows adds. Each item has its own try, so
        /// one failure doesn't stop the rest.
        /// </summary>
        private void ProcessEWSOrphans(ExchangeService exchangeService, EmployeeModel employee, List<EWSAppointmentModel> orphanEWSAppointments) {
            var addCount = 0;
            var deleteCount = 0;

            // This local list only satisfies the ref parameter of AddAppointmentToOT; the
            // collected IDs are dropped when the method returns.
            var processed = new List<string>();

            foreach (var ewsAppointment in orphanEWSAppointments) {
                try {
                    if (!string.IsNullOrWhiteSpace(ewsAppointment.OTLinkID)) {
                        _ewsService.DeleteEWSAppointment(exchangeService, ewsAppointment.UniqueID);
                        deleteCount++;
                    } else if (employee.ExchangeAddAppointments && string.IsNullOrWhiteSpace(ewsAppointment.OTLinkID)) {
                        AddAppointmentToOT(ewsAppointment.UniqueID, exchangeService, employee, ref processed);
                        addCount++;
                    }
                } catch (Exception ex) {
                    _logger.Debug($"[OMX] [Calendar Module] Failed to process Exchange Appointment with unique id = {ewsAppointment.UniqueID}", ex);
                }
            }

            _logger.Trace($"[OMX] [Calendar Module] Added {addCount} unlinked Exchange appointment(s) to OTW and deleted {deleteCount} appointments from EWS out of {orphanEWSAppointments.Count()} EWS orphan appointments(s)");
        }

        /// <summary>
        /// For OT appointments that are already linked, finds the Exchange item with the same link
        /// ID and pushes OT changes when OT is newer. Series are compared on modification time,
        /// occurrence count and deleted-occurrence count. Matched items are removed from the
        /// caller's list. With no link match, the code checks for a single Exchange item linked by
        /// schedule ID: if the OT appointment now repeats, that single is replaced by a series; a
        /// repeating appointment with no such single is skipped; anything else is recreated in
        /// Exchange.
        /// </summary>
        public void UpdateSyncedEWSAppointments(ExchangeService exchangeService, FolderId calendarFolderToSync,
            List<EWSAppointmentModel> unProcessedSyncedExchangeAppointments, List<AppointmentModel> syncedOTAppointments) {
            foreach (var otAppointment in syncedOTAppointments) {
                try {
                    bool isRepeatingOTAppointment = IsOTAppointmentRepeating(otAppointment);
                    if (isRepeatingOTAppointment && IsRepeatingOTAppointmentProcessed(otAppointment)) {
                        _logger.Trace($"[OMX] [Calendar Module] The OT repeat series with repeat ID = {otAppointment.ScheduleRepeatID} has already been processed. Skipping.");
                        continue;
                    }
                    // The link IDs must match exactly, and the first hit wins.
                    var linkedEWSAppointment = unProcessedSyncedExchangeAppointments.FirstOrDefault(x => x.OTLinkID == otAppointment.OTLinkID);

                    if (linkedEWSAppointment != null) {
                        _logger.Trace("[OMX] [Calendar Module] EWS match found, updating EWS appointment with matching OT appointment.");
                        unProcessedSyncedExchangeAppointments.Remove(linkedEWSAppointment);

                        if (isRepeatingOTAppointment && linkedEWSAppointment.AppointmentType != AppointmentType.Single) {
                            _logger.Trace("[OMX] [Calendar Module] The OT appointment is a repeating series.");
                            var ewsMasterAppointment = _ewsService.GetEWSMasterAppointment(exchangeService, linkedEWSAppointment.UniqueID);
                            // The occurrence count is refreshed from a count query before the
                            // comparison below uses it.
                            ewsMasterAppointment.NumberOfOccurrences = _ewsService.GetNumberOfOccurrences(exchangeService, calendarFolderToSync, ewsMasterAppointment.UniqueID);
                            var otRepeatingGroup = _repeatingGroups[otAppointment.ScheduleRepeatID];
                            _processed.Add(otRepeatingGroup);
                            // Every remaining item that shares the master's link ID is dropped, so
                            // other occurrences of the same series aren't matched again in this
                            // loop.
                            unProcessedSyncedExchangeAppointments.RemoveAll(x => x.OTLinkID == ewsMasterAppointment.OTLinkID);

                            // Any one difference triggers an update. For example, if the OT series
                            // has 10 occurrences and the Exchange master reports 8, the series is
                            // rewritten even if Exchange was modified later. A null
                            // deleted-occurrence list counts as 0.
                            if (otRepeatingGroup.Master.ModifiedAt > ewsMasterAppointment.LastModifiedTime
                                || otRepeatingGroup.RecurrenceModel.Occurrences != ewsMasterAppointment.NumberOfOccurrences
                                || otRepeatingGroup.RecurrenceModel.DeletedOccurrences != (ewsMasterAppointment.DeletedOccurrences?.Count ?? 0)) {
                                _logger.Trace("[OMX] [Calendar Module] The OT repeating series has been found to be modified more than the EWS repeating series. Updating the matching EWS repeating series.");
                                _ewsService.UpdateEWSAppointmentSeries(exchangeService, calendarFolderToSync, otRepeatingGroup, ewsMasterAppointment.UniqueID);
                            }
                        } else {
                            _logger.Trace("[OMX] [Calendar Module] The OT appointment is a single appointment.");
                            if (OMXUtility.IsDate1Greater(otAppointment.ModifiedDate, linkedEWSAppointment.LastModifiedTime)) {
                                _ewsService.UpdateEWSAppointment(exchangeService, calendarFolderToSync, linkedEWSAppointment.UniqueID, otAppointment);
                            }
                        }
                    } else {
                        // The expected link is built in the same "OTApt-" plus schedule ID form
                        // that CreateSingleOTAppointment writes; for example, schedule 42 gives
                        // "OTApt-42".
                        var linkedSingleEWSAppointment = unProcessedSyncedExchangeAppointments.FirstOrDefault(x => x.OTLinkID == string.Format("{0}{1}", "OTApt-", otAppointment.ScheduleID) && x.AppointmentType == AppointmentType.Single);
                        if (isRepeatingOTAppointment && linkedSingleEWSAppointment != null) {
                            _logger.Trace("[OMX] [Calendar Module] The OT appointment was originally a single appointment but has been made into a repeating series. Converting the matching EWS appointment into a repeating series as well.");
                            _processed.Add(_repeatingGroups[otAppointment.ScheduleRepeatID]);
                            unProcessedSyncedExchangeAppointments.Remove(linkedSingleEWSAppointment);
                            // The single item is deleted before the series is created, so if
                            // creation then fails, the calendar holds neither.
                            _ewsService.DeleteEWSAppointment(exchangeService, linkedSingleEWSAppointment.UniqueID);
                            _ewsService.CreateNewEWSAppointmentSeries(exchangeService, calendarFolderToSync, _repeatingGroups[otAppointment.ScheduleRepeatID]);
                        } else if (isRepeatingOTAppointment && linkedSingleEWSAppointment == null) {
                            _logger.Trace("[OMX] [Calendar Module] No EWS match found, but the OT appointment was changed to a repeating appointment. Skipping for now until we can find the appointment in the series that is matched to an EWS appointment.");
                            // Nothing is marked processed here, so another occurrence of the same
                            // series later in the list still gets its own attempt.
                            continue;
                        } else {
                            _logger.Trace($"[OMX] [Calendar Module] The OT appointment could not be matched to an EWS appointment. Assuming the EWS appointment is deleted. Importing OT apppointment with start date: {otAppointment.ScheduleBegin} to EWS");
                            _ewsService.CreateNewEWSAppointment(exchangeService, calendarFolderToSync, otAppointment, OMXUtility.AppointmentType.OTAppointmentModel);
                        }
                    }
                } catch (Exception ex) {
                    _logger.Debug($"[Calendar Module] Failed to update OT appointment with ID: {otAppointment.ScheduleID} to Exchange.", ex);
                }
            }
        }
        #endregion

        /// <summary>
        /// Fetches the Exchange item, splits its subject into contact and subject, and skips it
        /// when an OT appointment with the same display text, start, end and employee already
        /// exists. Otherwise it creates a placeholder OT appointment first. For a single item, the
        /// placeholder is linked and filled. For a series with more than one occurrence left, the
        /// placeholder is deleted and a repeat group is built. For a series with only one
        /// occurrence left, the series is collapsed into a single item linked to the placeholder.
        /// Only imported items are recorded in the ref list.
        /// </summary>
        private void AddAppointmentToOT(string ewsUniqueID, ExchangeService exchangeService, EmployeeModel employee, ref List<string> processedEWSAppointmentUniqueIDs) {
            var ewsAppointment = _ewsService.GetEWSAppointment(exchangeService, ewsUniqueID);
            var appointmentDetails = GetAppointmentDetailsBySubject(ewsAppointment.Subject);
            if (IsAppointmentAvailable(appointmentDetails.Subject, ewsAppointment.Start, ewsAppointment.End, employee.EmployeeID)) {
                _logger.Trace($"[OMX] [Calendar Module] EWS appointment with start date: {ewsAppointment.Start} is available to import.");
                var newApptID = _appointmentService.CreateAppointment(employee, appointmentDetails.Contact);

                if (ewsAppointment.AppointmentType != AppointmentType.Single) {
                    _logger.Trace("[OMX] [Calendar Module] EWS appointment to import is part of a repeating series.");
                    // The master is read through the occurrence's own unique ID, and its
                    // occurrence count is then overwritten with a count query on the employee's
                    // calendar folder.
                    var ewsMasterAppointment = _ewsService.GetEWSMasterAppointment(exchangeService, ewsUniqueID);
                    ewsMasterAppointment.NumberOfOccurrences = _ewsService.GetNumberOfOccurrences(exchangeService, employee.ExchangeCalendarFolderToSync, ewsMasterAppointment.UniqueID);
                    var ewsExceptions = _ewsService.GetEWSRecurrenceExceptionsWithUniqueID(exchangeService, ewsMasterAppointment.UniqueID);

                    // When more than one occurrence remains, the placeholder is not used, because
                    // CreateOTRepeatingGroup makes its own records.
                    if (!IsSingleOccurrence(exchangeService, ewsMasterAppointment, ewsExceptions)) {
                        _logger.Trace("[OMX] [Calendar Module] Creating repeating group in OT.");
                        _appointmentService.DeleteAppointment(newApptID);
                        CreateOTRepeatingGroup(exchangeService, employee, appointmentDetails.Contact, ewsMasterAppointment, ewsExceptions);
                    } else {
                        _logger.Trace("[OMX] [Calendar Module] EWS appointment to import is the last appointment in the series. Will convert the series into a single appointment.");
                        ConvertEWSRecurrenceToSingleAppointment(exchangeService, employee, newApptID, ewsMasterAppointment, ewsExceptions);
                    }
                } else {
                    _logger.Trace("[OMX] [Calendar Module] EWS appointment to import is single occurring appointment.");
                    CreateSingleOTAppointment(exchangeService, newApptID, ewsAppointment);
                }

                // The ID recorded is the one originally fetched, even when the conversion replaced
                // the Exchange item with a new one.
                processedEWSAppointmentUniqueIDs.Add(ewsAppointment.UniqueID);
            } else {
                _logger.Trace($"[OMX] [Calendar Module] Exchange appointment with date and start time = {ewsAppointment.Start} could not be added becuase it would create a duplicate. Skipping add.");
            }
        }

        /// <summary>
        /// Builds the link as "OTApt-" plus the new OT ID (for example, 17 gives "OTApt-17"),
        /// writes it to both the model and the Exchange item, then overwrites the OT record from
        /// that model.
        /// </summary>
        private void CreateSingleOTAppointment(ExchangeService exchangeService, int newApptID, EWSAppointmentModel ewsAppointment) {
            _logger.Trace("[Calendar Module] Creating single OT appointment.");
            var OTLinkID = string.Format("{0}{1}", "OTApt-", newApptID);
            // The model is stamped before UpdateAppointment, so the model passed in carries the
            // same link as the Exchange item.
            ewsAppointment.OTLinkID = OTLinkID;
            _ewsService.SetEWSAppointmentOTLinkID(exchangeService, ewsAppointment.UniqueID, OTLinkID);
            _appointmentService.UpdateAppointment(newApptID, ewsAppointment, OMXUtility.AppointmentType.EWSAppointmentModel);
        }

        /// <summary>
        /// The repeat record is created first because its ID forms the link "OTRpeatApt-" plus that
        /// ID. The link is stamped on the Exchange master before the OT occurrences are created.
        /// The new group is then registered and marked processed so that later events in the same
        /// pass skip it. Dictionary.Add throws if the repeat ID is already a key.
        /// </summary>
        private void CreateOTRepeatingGroup(ExchangeService exchangeService, EmployeeModel employee, string contactName, EWSAppointmentModel ewsMasterAppointment, List<EWSRecurrenceException> ewsExceptions) {
            _logger.Trace("[Calendar Module] Creating OT reapeting group.");
            var otRepeatRecord = _appointmentService.CreateRepeatRecord();
            var OTLinkID = string.Format("{0}{1}", "OTRpeatApt-", otRepeatRecord.fldScheduleRepeatID);
            ewsMasterAppointment.OTLinkID = OTLinkID;
            _ewsService.SetEWSAppointmentOTLinkID(exchangeService, ewsMasterAppointment.UniqueID, OTLinkID);
            var repeatingGroup = _appointmentService.CreateRepeatingOTAppointments(employee, contactName, otRepeatRecord, ewsMasterAppointment, ewsExceptions);
            _repeatingGroups.Add(otRepeatRecord.fldScheduleRepeatID, repeatingGroup);
            _processed.Add(repeatingGroup);
        }

        /// <summary>
        /// The last remaining occurrence is read before the series is deleted, since it can't be
        /// read afterwards. That occurrence is then recreated as a standalone Exchange item and
        /// read back by its new ID, and this new item is what gets linked to the placeholder OT
        /// appointment.
        /// </summary>
        private void ConvertEWSRecurrenceToSingleAppointment(ExchangeService exchangeService, EmployeeModel employee, int newOTAppointmentID, EWSAppointmentModel ewsMasterAppointment, List<EWSRecurrenceException> ewsExceptions) {
            _logger.Trace("[Calendar Module] Converting EWS recurring appointment to single appointment.");
            var lastOccurrence = _ewsService.GetLastRemainingOccurrence(ewsMasterAppointment, ewsExceptions, exchangeService, employee.ExchangeCalendarFolderToSync);
            _ewsService.DeleteEWSAppointment(exchangeService, ewsMasterAppointment.UniqueID);
            var modifiedAppointmentID = _ewsService.CreateNewEWSAppointment(exchangeService, employee.ExchangeCalendarFolderToSync, lastOccurrence, OMXUtility.AppointmentType.EWSAppointmentModel);
            var modifiedAppointment = _ewsService.GetEWSAppointment(exchangeService, modifiedAppointmentID);
            CreateSingleOTAppointment(exchangeService, newOTAppointmentID, modifiedAppointment);
        }

        /// <summary>
        /// Finds the OT side from the Exchange item's link ID. A repeat link picks the first
        /// appointment with that repeat ID; any other link picks by schedule ID. An Exchange item
        /// without a link ID makes the Contains call throw, and the callers' catch blocks log it.
        /// Series and single items then take separate paths, each updating OT only when Exchange is
        /// judged newer or different.
        /// </summary>
        private void UpdateOTAppointment(string ewsUniqueID, EmployeeModel employee, DateTime exchangeModifiedDate, ExchangeService exchangeService, ref List<string> processedEWSAppointmentUniqueIDs) {
            _logger.Trace("[Calendar Module] Updating OT appointment.");
            var ewsAppointment = _ewsService.GetEWSAppointment(exchangeService, ewsUniqueID);
            var appointmentID = OMXUtility.GetOTIDFromLinkID(ewsAppointment.OTLinkID);
            var otAppointment = (ewsAppointment.OTLinkID.Contains("OTRpeatApt-") ? _appointmentService.GetAppointments(db => db.tblSchedules.Where(x => x.fldScheduleRepeatID == appointmentID)) : _appointmentService.GetAppointments(db => db.tblSchedules.Where(x => x.fldScheduleID == appointmentID))).FirstOrDefault();

            if (otAppointment != null) {
                // Stops early when this series was already handled in the pass, for example
                // through another occurrence's event.
                if (IsOTAppointmentRepeating(otAppointment) && IsRepeatingOTAppointmentProcessed(otAppointment)) {
                    _logger.Trace($"[OMX] [Calendar Module] Repeat appointment with repeat id {otAppointment.ScheduleRepeatID} has already been processed.");
                    return;
                }

                if (ewsAppointment.AppointmentType != AppointmentType.Single) {
                    _logger.Trace("[OMX] [Calendar Module] Appointment identified as a repeat appointment.");
                    var ewsMasterAppointment = _ewsService.GetEWSMasterAppointment(exchangeService, ewsUniqueID);
                    // The indexer throws if the repeat ID isn't in the map built for this pass.
                    var otRepeatingGroup = _repeatingGroups[otAppointment.ScheduleRepeatID];

                    // A group without a recurrence model is rebuilt from the Exchange item, but
                    // only when IsValidRepeatingGroup accepts the group's events; otherwise the
                    // series is left out of this sync.
                    if (otRepeatingGroup.RecurrenceModel == null) {
                        _logger.Trace($"[OMX] [Calendar Module] The recurrence model for the OT repeating series could no longer be determined. Will try to recreate the recurrence model.");
                        if (!IsValidRepeatingGroup(otRepeatingGroup)) {
                            _logger.Trace($"[OMX] [Calendar Module] The recurrence model could no longer be determined. Skpping sync of repeating series with repeat id {otAppointment.ScheduleRepeatID}.");
                            return;
                        }
                        var recurrenceModel = OMXUtility.GetOTRecurrenceModel(ewsAppointment);
                        // The rebuilt model starts at the pattern start date combined with the
                        // time of day, and it spans the group's existing events.
                        recurrenceModel.Initialize(recurrenceModel.PatternStart.Time(recurrenceModel.TimeOfDay), recurrenceModel.Duration, otRepeatingGroup.Events);
                        otRepeatingGroup.SetModel(recurrenceModel);
                    } else if (!OMXUtility.IsRecurrenceMatch(otRepeatingGroup.RecurrenceModel, ewsMasterAppointment.Recurrence,
                        ewsMasterAppointment.FirstOccurrence, (int)ewsMasterAppointment.Duration.TotalMinutes)) {
                            _logger.Trace($"[OMX] [Calendar Module] The recurrence models for the EWS repeating series and the OT repeating series no longer match. Deleting the EWS repeating series and syncing the OT repeating series to Exchange.");
                            _ewsService.DeleteEWSAppointment(exchangeService, ewsMasterAppointment.UniqueID);
                            var ewsMasterAppointmentID = _ewsService.CreateNewEWSAppointmentSeries(exchangeService, new FolderId(employee.ExchangeCalendarFolderToSync), otRepeatingGroup);
                            ewsMasterAppointment = _ewsService.GetEWSMasterAppointment(exchangeService, ewsMasterAppointmentID);
                    }

                    _processed.Add(otRepeatingGroup);
                    var otRepeatingModifiedAt = otRepeatingGroup.Master.ModifiedAt;
                    var ewsExceptions = _ewsService.GetEWSRecurrenceExceptionsWithUniqueID(exchangeService, ewsMasterAppointment.UniqueID);

                    // OT is refreshed from Exchange when the Exchange item was modified later,
                    // when the occurrence or deleted-occurrence counts differ, or when the series
                    // has no end and the OT master was last modified on an earlier calendar day.
                    // For example, if the master was modified at 23:00 yesterday and it is now
                    // 00:30, the dates differ by one day, so the series is refreshed.
                    if (ewsAppointment.LastModifiedTime > otRepeatingModifiedAt || ewsMasterAppointment.NumberOfOccurrences != otRepeatingGroup.RecurrenceModel.Occurrences
                        || (ewsMasterAppointment.DeletedOccurrences?.Count ?? 0) != otRepeatingGroup.RecurrenceModel.DeletedOccurrences || (!ewsMasterAppointment.Recurrence.HasEnd && DateTime.Now.Date.Subtract(otRepeatingModifiedAt.Date).TotalDays >= 1d)) {
                        _logger.Trace("[OMX] [Calendar Module] The EWS repeating series has been found to be modified more than the OT repeating series. Updating the matching OT repeating series.");
                        var appointmentDetails = GetAppointmentDetailsBySubject(ewsMasterAppointment.Subject);
                        _appointmentService.UpdateRepeatingGroup(exchangeService, employee, appointmentDetails.Contact, otRepeatingGroup, ewsMasterAppointment, ewsExceptions);
                    }
                } else {
                    _logger.Trace("[OMX] [Calendar Module] Appointment identified as a single appointment.");
                    // The date compared is the one the caller passes in: the event timestamp, or
                    // the item's last-modified time during a catch-up.
                    if (OMXUtility.IsDate1Greater(exchangeModifiedDate, otAppointment.ModifiedDate)) {
                        _appointmentService.UpdateAppointment(appointmentID, ewsAppointment, OMXUtility.AppointmentType.EWSAppointmentModel);
                    }
                }

                // The item is recorded whenever an OT match was found, even if nothing needed
                // updating.
                processedEWSAppointmentUniqueIDs.Add(ewsAppointment.UniqueID);
            } else {
                _logger.Trace($"[OMX] [Calendar Module] Exchange appointment with date and start time = {ewsAppointment.Start} could not be updated because it has no matching OTW appointment.");
            }
        }

        /// <summary>
        /// Whether the Exchange item is a series or a single decides what is deleted. For a series,
        /// every OT appointment with that repeat ID is deleted, whatever its modification dates,
        /// and the group is marked processed. A single is deleted only when the Exchange time is
        /// later than the OT modified date. IDs are added to deletedIDs before the delete call
        /// runs.
        /// </summary>
        private void DeleteOTAppointment(string ewsUniqueID, DateTime exchangeModifiedDate, ExchangeService exchangeService, ref List<int> deletedIDs) {
            var ewsAppointment = _ewsService.GetEWSAppointment(exchangeService, ewsUniqueID);

            if (ewsAppointment.AppointmentType != AppointmentType.Single) {
                _logger.Trace("[OMX] [Calendar Module] OT appointment to delete is part of a repeating series.");
                var otRepeatID = OMXUtility.GetOTIDFromLinkID(ewsAppointment.OTLinkID);
                var appointments = _appointmentService.GetAppointments(db => db.tblSchedules.Where(x => x.fldScheduleRepeatID == otRepeatID));
                // The indexer throws if the repeat ID isn't in the map, and that happens before
                // anything is deleted.
                _processed.Add(_repeatingGroups[otRepeatID]);

                if (appointments.Any()) {
                    deletedIDs.AddRange(appointments.Select(x => x.ScheduleID));
                    _appointmentService.DeleteRepeatAppointments(otRepeatID);
                } else {
                    _logger.Trace($"[OMX] [Calendar Module] Skipping deleting appointments with repeat id = {otRepeatID} since none could be found in OT. Assuming appointments has already been deleted.");
                }
            } else {
                _logger.Trace("[OMX] [Calendar Module] OT appointment to delete is a single appointment.");
                var otAppointmentID = OMXUtility.GetOTIDFromLinkID(ewsAppointment.OTLinkID);
                var appointment = _appointmentService.GetAppointments(db => db.tblSchedules.Where(x => x.fldScheduleID == otAppointmentID)).FirstOrDefault();
                if (appointment != null) {
                    if (OMXUtility.IsDate1Greater(exchangeModifiedDate, appointment.ModifiedDate)) { // will only delete if the exchange appointment is actually the latest one
                        deletedIDs.Add(appointment.ScheduleID);
                        _appointmentService.DeleteAppointment(appointment.ScheduleID);
                    }
                } else {
                    _logger.Trace($"[OMX] [Calendar Module] Skipping deleting appointment id = {otAppointmentID} since it cannot be found in OT. Assuming appointment has already been deleted.");
                }
            }
        }

        /// <summary>
        /// Run this before SyncOTAppointmentsToEWS and UpdateSyncedEWSAppointments, because it
        /// rebuilds _repeatingGroups and clears _processed. It collects Exchange items starting at
        /// or after the sync date, plus recurring occurrences, and splits them into linked and
        /// unlinked. On the OT side it keeps the employee's appointments, and multi-staff ones that
        /// include the employee, starting at or after the same date. It marks as synced those whose
        /// schedule ID or repeat ID appears in a link.
        /// </summary>
        public void GetSyncedAndUnsyncedAppointments(ExchangeService exchangeService, FolderId calendarFolderToSync, EmployeeModel employee, DateTime syncAppointmentsFrom, 
            out List<EWSAppointmentModel> syncedEWSAppointments, out List<EWSAppointmentModel> orphanEWSAppointments, out List<AppointmentModel> syncedOTAppointments, 
            out List<AppointmentModel> unsyncedOTAppointments) {
                var employeeID = employee.EmployeeID;
                var allEWSAppointments = _ewsService.GetEWSAppointments(exchangeService, calendarFolderToSync, 
                    new SearchFilter.IsGreaterThanOrEqualTo(AppointmentSchema.Start, syncAppointmentsFrom));

                // Ordering by start and taking the last gives the latest start date; with no
                // items, today is used as the upper bound for the recurring query.
                var latestEWSAppointmentDate = allEWSAppointments.Any() ? allEWSAppointments.OrderBy(x => x.Start).LastOrDefault().Start.Date : DateTime.Now.Date;
                var recurringExceptions = _ewsService.GetEWSRecurringAppointments(exchangeService, calendarFolderToSync, syncAppointmentsFrom, latestEWSAppointmentDate);
                // Duplicates are judged by the model's own equality through Contains.
                allEWSAppointments.AddRange(recurringExceptions.Where(x => !allEWSAppointments.Contains(x)).ToList());

                syncedEWSAppointments = allEWSAppointments.Where(x => !string.IsNullOrWhiteSpace(x.OTLinkID)).ToList();
                orphanEWSAppointments = allEWSAppointments.Where(x => string.IsNullOrWhiteSpace(x.OTLinkID)).ToList();

                // Neither link prefix contains the other, so each link lands in at most one of the
                // two ID lists.
                var syncedOTAppointmentIDs = syncedEWSAppointments.Where(x => x.OTLinkID.Contains("OTApt-")).Select(x => OMXUtility.GetOTIDFromLinkID(x.OTLinkID)).ToList();
                var syncedRepeatingOTAppointmentIDs = syncedEWSAppointments.Where(x => x.OTLinkID.Contains("OTRpeatApt-")).Select(x => OMXUtility.GetOTIDFromLinkID(x.OTLinkID)).ToList();
                // Every schedule row is loaded, and the filtering below happens in memory.
                var allOTAppointments = _appointmentService.GetAppointments(db => db.tblSchedules).ToList();

                // Gets appointments where employee is included with other employees e.g. for trainings etc.
                var multiStaffAppointments = allOTAppointments.Where(x => x.ScheduleMultipleID > 0).ToList();
                var multiStaffAppointmentsToSync = multiStaffAppointments.Where(x => x.AssociatedEmployees.Contains(employeeID)).Select(x => x.ScheduleID).ToList();

                var OTAppointments = allOTAppointments.Where(x => x.EmployeeID == employeeID || multiStaffAppointmentsToSync.Contains(x.ScheduleID)).ToList();
                var syncAppointmentsFromOTAppointments = OTAppointments.Where(x => x.ScheduleBegin >= syncAppointmentsFrom).ToList();
                var syncedAppointments = syncAppointmentsFromOTAppointments.Where(x => syncedOTAppointmentIDs.Contains(x.ScheduleID)).ToList();
                // This adds the occurrences of linked series that weren't already picked up by
                // schedule ID.
                syncedAppointments.AddRange(syncAppointmentsFromOTAppointments.Where(x => syncedRepeatingOTAppointmentIDs.Contains(x.ScheduleRepeatID) && !syncedAppointments.Contains(x)));

                syncedOTAppointments = syncedAppointments;
                // Everything in range that isn't synced is unsynced, so together the two lists
                // cover the whole range.
                unsyncedOTAppointments = syncAppointmentsFromOTAppointments.Where(x => !syncedAppointments.Contains(x)).ToList();

                // Groups are built only from appointments with a positive repeat ID, and
                // _processed is cleared afterwards so the new pass starts with nothing handled.
                _repeatingGroups = _recurrenceEngine.GetRepeatingGroups(OTAppointments.Where(x => x.ScheduleRepeatID > 0).ToList());
                _processed.Clear();
        }

        /// <summary>
        /// Returns the schedule IDs of the employee's own appointments starting at or after the
        /// date. Unlike GetSyncedAndUnsyncedAppointments, it leaves out multi-staff appointments
        /// that merely include the employee.
        /// </summary>
        public List<int> GetAppointmentIDsToUpdate(EmployeeModel employee, DateTime syncAppointmentsFrom) {
            return _appointmentService.GetAppointments(db => db.tblSchedules.Where(x => x.fldScheduleEmployeeID == employee.EmployeeID && x.fldScheduleBegin >= syncAppointmentsFrom)).Select(x => x.ScheduleID).ToList();
        }

        #region Helpers

        /// <summary>
        /// Tries three rounds from strictest to loosest. The first round that finds anything wins,
        /// and within a round the first matching list item is returned. Returns null when no round
        /// matches.
        /// </summary>
        private EWSAppointmentModel FindEWSAppointmentMatch(AppointmentModel otAppointment, List<EWSAppointmentModel> ewsAppointments, EmployeeModel employee) {
            EWSAppointmentModel ewsAppointment = null;

            for (var i = 1; i <= 3; i++) {
                ewsAppointment = FilterEWSAppointmentsByRound(ewsAppointments, otAppointment, employee, i);
                if (ewsAppointment != null) break;
            }

            return ewsAppointment;
        }

        /// <summary>
        /// Round 1 needs the same contact company, start, end (or both all-day) and parsed subject.
        /// Round 2 drops the contact. Round 3 compares the raw Exchange subject in place of the
        /// parsed one. Items whose start can't be converted are skipped. The subject is parsed and
        /// the contact looked up for every item in every round.
        /// </summary>
        private EWSAppointmentModel FilterEWSAppointmentsByRound(List<EWSAppointmentModel> ewsAppointments, AppointmentModel otAppointment, EmployeeModel employee, int round) {
            var otCompany = OMXUtility.GetCompanyName(otAppointment.ContactID);
            var otDisplayAs = otAppointment.DisplayAs;
            var match = false;
            EWSAppointmentModel matched = null;

            foreach (var ewsAppointment in ewsAppointments) {
                if (IsValidAppointment(ewsAppointment)) {
                    var appointmentDetails = GetAppointmentDetailsBySubject(ewsAppointment.Subject);
                    var contactId = OMXUtility.FindOTContact(appointmentDetails.Contact, employee);
                    // When the contact resolves to an OT contact, its company name replaces the
                    // parsed text so it compares like otCompany; otherwise the parsed text is
                    // compared as it is.
                    if (contactId != null) appointmentDetails.Contact = OMXUtility.GetCompanyName(contactId.Value);

                    switch (round) {
                        case 1:
                            match = appointmentDetails.Contact.Relax(false) == otCompany && ewsAppointment.Start.Relax() == otAppointment.ScheduleBegin.Relax()
                            && (ewsAppointment.End.Relax() == otAppointment.ScheduleEnd.Relax() || ewsAppointment.IsAllDayEvent && otAppointment.IsAllDay)
                            && appointmentDetails.Subject.Relax(false) == otDisplayAs.Relax(false);
                            break;
                        case 2:
                            match = ewsAppointment.Start.Relax() == otAppointment.ScheduleBegin.Relax()
                             && (ewsAppointment.End.Relax() == otAppointment.ScheduleEnd.Relax() || ewsAppointment.IsAllDayEvent && otAppointment.IsAllDay)
                             && appointmentDetails.Subject.Relax(false) == otDisplayAs.Relax(false);
                            break;
                        case 3:
                            match = ewsAppointment.Start.Relax() == otAppointment.ScheduleBegin.Relax()
                              && (ewsAppointment.End.Relax() == otAppointment.ScheduleEnd.Relax() || ewsAppointment.IsAllDayEvent && otAppointment.IsAllDay)
                              && ewsAppointment.Subject.Relax(false) == otDisplayAs.Relax(false);
                            break;
                    }

                    if (match) {
                        matched = ewsAppointment;
                        break;
                    }
                }
            }

            return matched;
        }

        private AppointmentModel FindOTAppointmentMatchWithExternalID(string otLinkID) {
            var scheduleID = OMXUtility.GetOTIDFromLinkID(otLinkID);
            // A null link takes the schedule-ID branch of the query.
            return _appointmentService.GetAppointments(x => otLinkID != null && otLinkID.Contains("OTRpeatApt-") ? x.tblSchedules.Where(y => y.fldScheduleRepeatID == scheduleID) : x.tblSchedules.Where(y => y.fldScheduleID == scheduleID)).FirstOrDefault();
        }

        /// <summary>
        /// Splits at the first "~": the text before it is the contact, and the text after it,
        /// passed through StripStatus, is the subject. For example, "Contact ~ Meeting" gives the
        /// contact "Contact" and the subject from " Meeting". A trailing "~" gives an empty
        /// subject. Without "~", contact and subject are both the whole stripped subject. A null
        /// subject throws.
        /// </summary>
        private AppointmentDetails GetAppointmentDetailsBySubject(string subject) {
            var appointmentDetails = new AppointmentDetails();
            int splitIndex = subject.IndexOf("~");

            if (splitIndex == -1) {
                appointmentDetails.Contact = OMXUtility.StripStatus(subject).Trim();
                appointmentDetails.Subject = appointmentDetails.Contact;
            } else {
                appointmentDetails.Contact = subject.Substring(0, splitIndex).Trim();
                appointmentDetails.Subject = subject.Length > splitIndex + 1 ? OMXUtility.StripStatus(subject.Substring(splitIndex + 1)).Trim() : string.Empty;
            }

            return appointmentDetails;
        }

        /// <summary>
        /// An appointment counts as valid when converting its start to local time doesn't throw;
        /// the converted value itself is thrown away.
        /// </summary>
        private bool IsValidAppointment(EWSAppointmentModel ewsAppointment) {
            try {
                DateTime.SpecifyKind(ewsAppointment.Start, DateTimeKind.Utc).ToLocalTime();
            } catch (Exception ex) {
                _logger.Debug($"[Calendar Module] Could not access StartUTC for the appointment: {ewsAppointment.Subject}", ex);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Counts the rows in the employee's appointment query that match the display text (null is
        /// treated as empty on both sides), the start, the end and the employee. The slot is
        /// available only when that count is zero. The placeholders {0} to {4} are filled in order,
        /// with each value passed through ToSql.
        /// </summary>
        private bool IsAppointmentAvailable(string subject, DateTime start, DateTime end, int employeeID) {
            subject = subject.IfNull("");
            var appointmentSQLString = OMXUtility.GetAppointmentFromSQLString(employeeID);

            var sqlString = @"
                    select
                        count( * )
                    from ( {0} ) s
                    where
                        isnull( fldDisplayAs, '' ) = {1} and
                        fldScheduleBegin = {2} and
                        fldScheduleEnd = {3} and
                        fldScheduleEmployeeID = {4}".Fill(appointmentSQLString, subject.ToSql(), start.ToSql(), end.ToSql(), employeeID).ToLine();

            var result = LinqLayer.Utility.RunScalar(sqlString).As<int>();
            return result == 0 ? true : false;
        }

        private bool IsRepeatingOTAppointmentProcessed(AppointmentModel appointment) {
            // Throws KeyNotFoundException for a repeat ID that isn't mapped; the callers test
            // IsOTAppointmentRepeating first.
            return _processed.Contains(_repeatingGroups[appointment.ScheduleRepeatID]);
        }

        /// <summary>
        /// An appointment counts as repeating only when it has a positive repeat ID, a group exists
        /// for that ID, and the group has a recurrence model; a group without a model is treated as
        /// a single appointment here.
        /// </summary>
        private bool IsOTAppointmentRepeating(AppointmentModel appointment) {
            return appointment.ScheduleRepeatID > 0 && _repeatingGroups.ContainsKey(appointment.ScheduleRepeatID) && _repeatingGroups[appointment.ScheduleRepeatID].RecurrenceModel != null;
        }

        /// <summary>
        /// True when the series has an end and the deleted exceptions number one less than the
        /// occurrences. For example, 5 occurrences with 4 deleted leaves one, so the result is
        /// true. A series with no end is never treated as a single occurrence.
        /// </summary>
        private bool IsSingleOccurrence(ExchangeService exchangeService, EWSAppointmentModel ewsMasterAppointment, List<EWSRecurrenceException> ewsExceptions) {
            return ewsMasterAppointment.Recurrence.HasEnd && ewsExceptions.Count(x => x.IsDeleted) == ewsMasterAppointment.NumberOfOccurrences - 1;
        }

        /// <summary>
        /// A group is invalid if two events start on the same date. Negative durations are checked
        /// only when there are no such duplicates, and any negative duration also makes the group
        /// invalid.
        /// </summary>
        private bool IsValidRepeatingGroup(RepeatingGroup otRepeatingGroup) {
            DateTime? duplicateEvents = otRepeatingGroup.Events.GroupBy(x => x.ScheduleBegin.Date).Where(x => x.Count() > 1).Select(x => new DateTime?(x.Key)).FirstOrDefault();
            string[] invalidEvents = !duplicateEvents.HasValue ? otRepeatingGroup.Events.Where(x => x.Duration < 0).Select(x => x.ToString()).ToArray() : new string[0];
            return !duplicateEvents.HasValue && invalidEvents.Length == 0;
        }
        #endregion
    }
}
