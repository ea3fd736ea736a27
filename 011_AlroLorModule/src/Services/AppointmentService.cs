/*
 * Keeps local schedule rows (tblSchedule) in step with Exchange appointments, both single
 * appointments and recurring series. Each public method opens its own repository from the injected
 * factory, disposes it when done, and logs any failure at Debug before rethrowing. A new series is
 * built in order: CreateRepeatRecord makes the repeat row, then CreateRepeatingOTAppointments
 * copies the Exchange master onto it and adds occurrences one at a time. Each occurrence goes
 * through CreateAppointment, UpdateAppointment, a reread through GetAppointments, and a final
 * UpdateAppointment. UpdateRepeatingGroup reconciles an existing group by remapping its master,
 * rebuilding the pattern when a newer Exchange pattern differs, extending open-ended series and
 * applying Exchange exceptions.
 */
using Common.Logging;
using AutoMapper;
using LinqLayer;
using AlroLor.Module.Data_Classes;
using AlroLor.Module.Models;
using AlroLor.Module.Utilities;
using AlneBex.DAL.Repositories;
using AlneBex.DAL.Optimizations;
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Exchange.WebServices.Data;

namespace AlroLor.Module.Services
{
    public class AppointmentService : IAppointmentService
    {
        /// <summary>
        /// The logger, mapper, repository factory and optimization profile are the only state the
        /// service holds, and all of them are set once in the constructor.
        /// </summary>
        private readonly ILog _logger;
        private readonly IMapper _mapper;
        /// <summary>
        /// Called once per operation so that each method works on a fresh repository that its using
        /// block disposes. Nested helper calls therefore open repositories of their own.
        /// </summary>
        private readonly Func<IScheduleRepository> _appointmentFactory;
        /// <summary>
        /// The same profile object is passed to every repository.Get in this class, so the column
        /// list registered in the constructor applies to all of these reads.
        /// </summary>
        private IOptimizationProfile _optimization { get; set; }

        public AppointmentService(ILoggerFactoryAdapter loggerFactory, IMapper mapper, Func<IScheduleRepository> appointmentFactory, IOptimizationProfile optimization)
        {
            _logger = loggerFactory.GetLogger(GetType());
            _mapper = mapper;
            _appointmentFactory = appointmentFactory;
            _optimization = optimization;

            // Registers the listed tblSchedule columns with the profile. This happens before any
            // method can run, so every read below uses this configured profile.
            _optimization
                .Optimize<tblSchedule>(
                    x => x.fldScheduleID,
                    x => x.fldScheduleContactID,
                    x => x.fldScheduleDurationHr,
                    x => x.fldScheduleDurationMin,
                    x => x.IsAllDay,
                    x => x.fldSchedulePopup,
                    x => x.fldSchedulePopupUnit,
                    x => x.fldSchedulePopupValue,
                    x => x.fldPriority,
                    x => x.fldScheduleBegin,
                    x => x.fldScheduleEnd,
                    x => x.fldModifiedDate,
                    x => x.fldScheduleNotes,
                    x => x.fldDisplayAs,
                    x => x.fldScheduleConfirmed,
                    x => x.fldScheduleCancelled,
                    x => x.fldScheduleCompleted,
                    x => x.fldLocation);
        }

        /// <summary>
        /// Gets a list of appointments using the specified expression.
        /// </summary>
        /// <param name="query">Expression used for query.</param>
        /// <returns>List of appointments.</returns>
        public List<AppointmentModel> GetAppointments(System.Linq.Expressions.Expression<Func<PelriNorDataContext, IQueryable<tblSchedule>>> query)
        {
            // Starts as an empty list, so a query that matches no rows returns an empty list
            // rather than null.
            List<AppointmentModel> appointments = new List<AppointmentModel>();

            try
            {
                using (IScheduleRepository repository = _appointmentFactory.Invoke())
                {
                    // The second OrderBy sets the primary sort key, so the mapped rows come back
                    // ordered by ScheduleEnd. Callers in this class filter by a single
                    // fldScheduleID and take FirstOrDefault, which gives null when the row is
                    // missing.
                    appointments = _mapper.Map<List<AppointmentModel>>(repository.Get(query, optimization: _optimization).OrderBy(x => x.ScheduleBegin).OrderBy(x => x.ScheduleEnd));
                }
            }
            catch (Exception ex)
            {
                _logger.Debug("[Appointment Service] Failed to get OT appointments. Logging Exception.", ex);
                // Rethrows after logging, so callers see the failure and never get the empty list
                // that was set up front.
                throw ex;
            }

            return appointments;
        }

        /// <summary>
        /// Creates an PelriNor appointment.
        /// </summary>
        /// <param name="employee">Employee model.</param>
        /// <param name="contactName">Name of the contact.</param>
        /// <returns>The PelriNor appointment ID.</returns>
        public int CreateAppointment(EmployeeModel employee, string contactName)
        {
            // Keeps 0 only until the saved row's ScheduleID is read back. On failure the method
            // throws instead of returning 0.
            int otID = 0;

            try
            {
                using (IScheduleRepository repository = _appointmentFactory.Invoke())
                {
                    using (EventTypeManager eventManager = new EventTypeManager(true))
                    {
                        // Creates a mostly blank row. Callers copy the real appointment details
                        // onto it afterwards through UpdateAppointment.
                        Schedule appointment = repository.Create();
                        DateTime now = DateTime.Now;
                        // Stores the creation date with its time part cut to midnight. For
                        // example, 14:35:10 on a given day is stored as that day at 00:00.
                        appointment.CreatedDate = new DateTime(now.Year, now.Month, now.Day);
                        // Stores the time of day on the date 1899-12-30, the zero date of OLE
                        // Automation dates, so only the hours, minutes and seconds carry meaning.
                        appointment.CreatedTime = new DateTime(1899, 12, 30, now.Hour, now.Minute, now.Second);
                        appointment.Maker = employee.EmployeeID;
                        // Looks up the contact by name for this employee. When that returns null,
                        // it falls back to the company's unspecified-contact ID.
                        appointment.ContactID = OMXUtility.FindOTContact(contactName, employee) ?? OMXUtility.FindUnspecifiedID(employee.CompanyID);
                        // A ScheduleTypeID of 0 means the employee has no type set, so the first
                        // event type from the manager is used. If the manager yields none,
                        // FirstOrDefault returns null and the dereference throws into the catch
                        // below.
                        appointment.ScheduleTypeID = employee.ScheduleTypeID == 0 ? eventManager.FirstOrDefault().EventTypeID : employee.ScheduleTypeID;
                        appointment.EmployeeID = employee.EmployeeID;
                        repository.Save(appointment);
                        _logger.Trace($"[OMX] [Appointment Service] Created appointment with fldScheduleID = {appointment.ScheduleID}.");

                        // The ID is read after Save, so it is the value the repository assigned to
                        // the stored row.
                        otID = appointment.ScheduleID;
                    }
                }
            }
            catch (Exception ex)
            {
                _logger.Debug("[Appointment Service] Failed to create new appointment. Logging Exception.", ex);
                throw ex;
            }

            return otID;
        }

        /// <summary>
        /// Creates a repeat record in PelriNor.
        /// </summary>
        /// <returns>The newly created repeat record.</returns>
        public tblScheduleRepeat CreateRepeatRecord()
        {
            tblScheduleRepeat newRepeatRecord = null;

            try
            {
                using (IScheduleRepository repository = _appointmentFactory.Invoke())
                {
                    // The repository creates the repeat row. Its fldScheduleRepeatID is then used
                    // to tie each occurrence to the series.
                    newRepeatRecord = repository.CreateRepeatingRecord();
                    _logger.Trace($"[OMX] [Appointment Service] Created new repeat record with repeat ID = {newRepeatRecord.fldScheduleRepeatID}.");
                }
            }
            catch (Exception ex)
            {
                _logger.Debug($"[Appointment Service] Failed to create new repeat record. Logging Exception.", ex);
                throw ex;
            }

            return newRepeatRecord;
        }

        /// <summary>
        /// Creates the PelriNor repeating appointments.
        /// </summary>
        /// <param name="employee">Employee model.</param>
        /// <param name="contactName">Name of the contact.</param>
        /// <param name="newRepeatRecord">The new OT repeat record.</param>
        /// <param name="ewsMasterAppointment">The EWS master appointment.</param>
        /// <param name="ewsExceptions">List of EWS appointment exceptions.</param>
        /// <returns>The RepeatingGroup object containing the newly created OT repeat records information.</returns>
        public RepeatingGroup CreateRepeatingOTAppointments(EmployeeModel employee, string contactName, tblScheduleRepeat newRepeatRecord, EWSAppointmentModel ewsMasterAppointment, List<EWSRecurrenceException> ewsExceptions)
        {
            RepeatingGroup newOTRepeatingGroup = null;

            try
            {
                using (IScheduleRepository repository = _appointmentFactory.Invoke())
                {
                    _logger.Trace("[Appointment Service] Updating OT master appointment.");
                    // Maps the Exchange master to a Schedule only so its details can be copied
                    // onto the repeat row. No schedule row is saved from this object.
                    Schedule otMasterDetails = _mapper.Map<Schedule>(ewsMasterAppointment);
                    UpdateRepeatRecord(newRepeatRecord, otMasterDetails);

                    // The recurrence model tracks the next date, PatternEnd and the Occurrences
                    // count. Inside the loop, only AddOccurrence and AddMissingOccurrence change
                    // it, so those calls move the loop toward its exit.
                    RecurrenceModel otRecurrenceModel = OMXUtility.GetOTRecurrenceModel(ewsMasterAppointment);
                    DateTime today = DateTime.Now.Date;

                    _logger.Trace($"[OMX] [Appointment Service] Creating the occurences in OT.");
                    // Since && binds tighter than ||, the test reads (no end AND window not yet
                    // reached) OR fewer occurrences than Exchange reports. The window is 366 days
                    // ahead of today for non-daily patterns and 31 days for daily ones. For a
                    // series with an end and NumberOfOccurrences 5, only the count applies, so the
                    // loop runs while Occurrences is 0 to 4.
                    while ((!ewsMasterAppointment.Recurrence.HasEnd &&
                        (otRecurrenceModel.RecurrenceType != RecurrenceModel.RecurType.rcDaily && otRecurrenceModel.PatternEnd.Subtract(today).TotalDays < 366 ||
                        otRecurrenceModel.RecurrenceType == RecurrenceModel.RecurType.rcDaily && otRecurrenceModel.PatternEnd.Subtract(today).TotalDays < 31)) ||
                        otRecurrenceModel.Occurrences < ewsMasterAppointment.NumberOfOccurrences)
                    {
                        // Matches an exception to the next slot by calendar date only, so the time
                        // of day is ignored.
                        EWSRecurrenceException ewsException = ewsExceptions.FirstOrDefault(x => x.OriginalDate.Date == otRecurrenceModel.GetNext().Date);
                        if (ewsException != null && ewsException.IsDeleted)
                        {
                            _logger.Trace($"[OMX] [Appointment Service] The EWS occurence is deleted. Skipping add of new occurence in OT.");
                            // A deleted occurrence gets no local row, but the slot is still
                            // recorded in the model so that counting and the next date move on.
                            otRecurrenceModel.AddMissingOccurrence();
                        }
                        else
                        {
                            // Creates a blank row first, because the mapping and reread steps
                            // below need an existing ID.
                            int newOTID = CreateAppointment(employee, contactName);

                            if (ewsException != null)
                            {
                                _logger.Trace($"[OMX] [Appointment Service] The EWS occurence was modified. Updating the newly created OT appointment to match this updated exception.");
                                EWSAppointmentModel ewsException_mapped = _mapper.Map<EWSAppointmentModel>(ewsException.Appointment);
                                // A modified occurrence takes its details, including its own
                                // times, from the Exchange exception rather than from the master.
                                UpdateAppointment(newOTID, ewsException_mapped, OMXUtility.AppointmentType.EWSAppointmentModel);
                            }
                            else
                            {
                                _logger.Trace($"[Appointment Service] No EWS exception detected. Copying the EWS master to the new OT appointment.");
                                UpdateAppointment(newOTID, ewsMasterAppointment, OMXUtility.AppointmentType.EWSAppointmentModel);
                            }

                            // The row was just created and saved under newOTID, so this ID lookup
                            // is expected to find it. The reread model is what receives the slot's
                            // dates and the repeat ID.
                            AppointmentModel newOTOccurenceDetails = GetAppointments(db => db.tblSchedules.Where(x => x.fldScheduleID == newOTID)).FirstOrDefault();
                            // Records the occurrence in the model and returns the start time the
                            // pattern gives for this slot.
                            DateTime newStartTime = otRecurrenceModel.AddOccurrence(newOTOccurenceDetails);

                            // Exceptions keep the times mapped from Exchange. Only occurrences
                            // copied from the master take the pattern's start time.
                            if (ewsException == null)
                            {
                                _logger.Trace($"[Appointment Service] Updating the OT appointment with the proper dates.");
                                newOTOccurenceDetails.ScheduleBegin = newStartTime;
                                // The end is the start plus Duration in minutes. For example, a
                                // 09:00 start with Duration 60 ends at 10:00.
                                newOTOccurenceDetails.ScheduleEnd = newOTOccurenceDetails.ScheduleBegin.AddMinutes(newOTOccurenceDetails.Duration);
                            }

                            _logger.Trace($"[Appointment Service] Asssociating the appointment to the new OT recurring series.");
                            // Linking each occurrence to the repeat record is what groups the rows
                            // into one series.
                            newOTOccurenceDetails.ScheduleRepeatID = newRepeatRecord.fldScheduleRepeatID;
                            UpdateAppointment(newOTID, newOTOccurenceDetails, OMXUtility.AppointmentType.OTAppointmentModel);
                        }
                    }

                    // The group is built from the model after the loop, so it reflects every
                    // occurrence added or skipped.
                    newOTRepeatingGroup = new RepeatingGroup(otRecurrenceModel);
                }
            }
            catch (Exception ex)
            {
                _logger.Debug($"[Appointment Service] Failed to create new repeat group. Logging Exception.", ex);
                throw ex;
            }

            return newOTRepeatingGroup;
        }

        /// <summary>
        /// Updates the OT appointment using the specified appointment type of detials.
        /// </summary>
        /// <param name="appointmentID">The PelriNor appointment ID.</param>
        /// <param name="appointmentDetails">The repeating appointment details.</param>
        /// <param name="appointmentType">The appointment type of details provided.</param>
        public void UpdateAppointment(int appointmentID, Object appointmentDetails, OMXUtility.AppointmentType appointmentType)
        {
            try
            {
                using (IScheduleRepository repository = _appointmentFactory.Invoke())
                {
                    // Loads the row through the shared optimization profile. A missing ID is
                    // turned into an ArgumentException, which the catch below logs and rethrows.
                    Schedule dbAppointment = repository.Get(db => db.tblSchedules.Where(x => x.fldScheduleID == appointmentID), optimization: _optimization).FirstOrDefault();
                    if (dbAppointment == null)
                    {
                        throw new ArgumentException($"Error updating appointment. Appointment with id = {appointmentID} is not found.");
                    }

                    // The object is cast to the type named by appointmentType, so passing a
                    // mismatched pair throws InvalidCastException. Any other enum value maps
                    // nothing, yet the row is still saved.
                    switch (appointmentType)
                    {
                        case OMXUtility.AppointmentType.OTAppointmentModel:
                            _mapper.Map((AppointmentModel)appointmentDetails, dbAppointment);
                            break;
                        case OMXUtility.AppointmentType.EWSAppointmentModel:
                            _mapper.Map((EWSAppointmentModel)appointmentDetails, dbAppointment);
                            break;
                        case OMXUtility.AppointmentType.RepeatAppointmentModel:
                            _mapper.Map((RepeatAppointmentModel)appointmentDetails, dbAppointment);
                            break;
                    }

                    repository.Save(dbAppointment);
                    _logger.Trace($"[OMX] [Appointment Service] Updated appointment with fldScheduleID = {appointmentID}.");
                }
            }
            catch (Exception ex)
            {
                _logger.Debug($"[Appointment Service] Failed to update appoinntment with ID = {appointmentID}. Logging Exception.", ex);
                throw ex;
            }
        }

        /// <summary>
        /// Updates the OT repeating appointments by comparing the given EWS appointments.
        /// </summary>
        /// <param name="exchangeService">Object used for communications with the Exchange EWS service.</param>
        /// <param name="employee">Employee model.</param>
        /// <param name="contactName">Name of the contact.</param>
        /// <param name="otRepeatGroup">The OT repeat group to be updated.</param>
        /// <param name="ewsMasterAppointment">The EWS master appointment to use for updating.</param>
        /// <param name="ewsExceptions">The EWS appointment exceptions to use for updating.</param>
        public void UpdateRepeatingGroup(ExchangeService exchangeService, EmployeeModel employee, string contactName, RepeatingGroup otRepeatGroup, EWSAppointmentModel ewsMasterAppointment, List<EWSRecurrenceException> ewsExceptions)
        {
            try
            {
                using (IScheduleRepository repository = _appointmentFactory.Invoke())
                {
                    RecurrenceModel otRecurrenceModel = otRepeatGroup.RecurrenceModel;
                    // Both modified times are read before the mapping on the next lines, so the
                    // comparisons below use the values from before any Exchange data is copied in.
                    DateTime ewsMasterAppointmentLastModifedTime = ewsMasterAppointment.LastModifiedTime;
                    DateTime otMasterAppointmentLastModifiedTime = otRepeatGroup.Master.ModifiedAt;

                    //Update master record. We are only concerned with the recurrence pattern contained in the master record.
                    _logger.Trace($"[OMX] [Appointment Service] Updating the OT master appointment.");
                    _mapper.Map(ewsMasterAppointment, otRepeatGroup.Master);
                    otRepeatGroup.Master.Freeze();

                    //If the EWS master record was modified at a later date than the OT master record, we will compare the recurrence models.
                    if (ewsMasterAppointment.LastModifiedTime > otMasterAppointmentLastModifiedTime)
                    {
                        //If the recurrence patterns of the EWS master and OT master records do not match.
                        if (!OMXUtility.IsRecurrenceMatch(otRecurrenceModel, ewsMasterAppointment.Recurrence, ewsMasterAppointment.FirstOccurrence, (int)ewsMasterAppointment.Duration.TotalMinutes))
                        {
                            _logger.Trace($"[OMX] [Appointment Service] The recurrence models for the EWS repeating series and the OT repeating series no longer match. Updating the OT repeating series with the series from Exchange.");
                            // The existing occurrences are copied before the definition changes,
                            // so Initialize can receive the series as it stood.
                            List<AppointmentModel> existingOTOccurrences = otRepeatGroup.Events.ToList();
                            otRecurrenceModel.UpdateDefinition(OMXUtility.GetOTRecurrenceModel(ewsMasterAppointment));
                            // The occurrence start time of day comes from the original start of
                            // the first Exchange occurrence, not from the master's own start.
                            TimeSpan newOccurrenceStartTime = ewsMasterAppointment.FirstOccurrence.OriginalStart.TimeOfDay;
                            // A duration of exactly 1440 minutes is stored as 0. The value is
                            // taken from the Exchange duration.
                            int newOccurrenceDuration = ((int)ewsMasterAppointment.Duration.TotalMinutes) != 1440 ? (int)ewsMasterAppointment.Duration.TotalMinutes : 0;
                            // Rebuilds the model from the Exchange recurrence start date at that
                            // time of day, using the new duration and the earlier occurrences.
                            otRecurrenceModel.Initialize(ewsMasterAppointment.Recurrence.StartDate.Time(newOccurrenceStartTime), newOccurrenceDuration, existingOTOccurrences);
                            otRepeatGroup.UpdateModel(otRecurrenceModel);
                        }
                    }

                    // Only open-ended series are extended here, using the same 366-day and 31-day
                    // windows as the creation loop. Unlike that loop, there is no occurrence count
                    // or exception check.
                    if (!ewsMasterAppointment.Recurrence.HasEnd)
                    {
                        _logger.Trace($"[OMX] [Appointment Service] EWS repeating series is infinite. Creating the next couple of instances if necessary.");
                        DateTime today = DateTime.Now.Date;
                        while ((otRecurrenceModel.RecurrenceType != RecurrenceModel.RecurType.rcDaily && 
                            otRecurrenceModel.PatternEnd.Subtract(today).TotalDays < 366 ||
                            otRecurrenceModel.RecurrenceType == RecurrenceModel.RecurType.rcDaily && 
                            otRecurrenceModel.PatternEnd.Subtract(today).TotalDays < 31))
                        {
                            int newOTID = CreateAppointment(employee, contactName);
                            // New occurrences copy the group master through the
                            // RepeatAppointmentModel mapping. Their dates are then set from the
                            // pattern below.
                            UpdateAppointment(newOTID, otRepeatGroup.Master, OMXUtility.AppointmentType.RepeatAppointmentModel);
                            AppointmentModel newOTOccurenceDetails = GetAppointments(db => db.tblSchedules.Where(x => x.fldScheduleID == newOTID)).FirstOrDefault();
                            newOTOccurenceDetails.ScheduleBegin = otRecurrenceModel.AddOccurrence(newOTOccurenceDetails);
                            newOTOccurenceDetails.ScheduleEnd = newOTOccurenceDetails.ScheduleBegin.AddMinutes(newOTOccurenceDetails.Duration);
                            UpdateAppointment(newOTID, newOTOccurenceDetails, OMXUtility.AppointmentType.OTAppointmentModel);
                        }
                    }

                    _logger.Trace($"[OMX] [Appointment Service] Syncing EWS exceptions to OT.");
                    // Only exceptions dated on or before PatternEnd are applied, since local
                    // occurrences exist only up to that date.
                    IEnumerable<EWSRecurrenceException> ewsExceptionsOfInterest = ewsExceptions.Where(x => x.OriginalDate.Date <= otRecurrenceModel.PatternEnd);

                    foreach (EWSRecurrenceException ewsException in ewsExceptionsOfInterest)
                    {
                        if (ewsException.IsDeleted)
                        {
                            // When the local master is newer than the Exchange master, the local
                            // series wins and the occurrence is kept. With equal times, the delete
                            // path below runs.
                            if (ewsMasterAppointmentLastModifedTime < otMasterAppointmentLastModifiedTime)
                            {
                                _logger.Trace($"[OMX] [Appointment Service] The OT repeating series has a greater modified date than the EWS occurence. The OT occurence with start date: {ewsException.OriginalDate}, will not be deleted.");
                            }
                            else
                            {
                                _logger.Trace($"[OMX] [Appointment Service] EWS occurence is deleted. Checking if we need to delete the matching OT occurrence.");
                                AppointmentModel otExistingOccurrence = otRecurrenceModel.GetOccurrence(ewsException.OriginalDate);
                                // An occurrence is removed only when it exists locally and the
                                // employee allows Exchange deletes. The row is deleted first and
                                // then dropped from the model.
                                if (otExistingOccurrence != null && employee.ExchangeDeleteAppointments)
                                {
                                    DeleteAppointment(otExistingOccurrence.ScheduleID);
                                    otRecurrenceModel.DeleteOccurrence(ewsException.OriginalDate);
                                }
                            }
                        }
                        else
                        {
                            EWSAppointmentModel ewsException_Mapped = _mapper.Map<EWSAppointmentModel>(ewsException.Appointment);
                            AppointmentModel existingOTOccurrence = otRecurrenceModel.GetOccurrence(ewsException.OriginalDate);
                            // A missing occurrence is created only when the employee allows
                            // Exchange adds. An existing one is updated whatever that setting is,
                            // and a missing one with adds off is left alone.
                            if (existingOTOccurrence == null && employee.ExchangeAddAppointments)
                            {
                                _logger.Trace($"[OMX] [Appointment Service] Matching OT occurrence does not exist for EWS exception. Creating new OT appointment.");
                                int newOTID = CreateAppointment(employee, contactName);
                                UpdateAppointment(newOTID, ewsException_Mapped, OMXUtility.AppointmentType.EWSAppointmentModel);
                                AppointmentModel newOTOccurenceDetails = GetAppointments(db => db.tblSchedules.Where(x => x.fldScheduleID == newOTID)).FirstOrDefault();
                                // Stores the new row in the model under the exception's original
                                // date, so later lookups by that date find it.
                                otRecurrenceModel.UpdateOccurrence(ewsException.OriginalDate, newOTOccurenceDetails);
                            }
                            else if (existingOTOccurrence != null)
                            {
                                _logger.Trace($"[OMX] [Appointment Service] Updating matching OT occurrence.");
                                UpdateAppointment(existingOTOccurrence.ScheduleID, ewsException_Mapped, OMXUtility.AppointmentType.EWSAppointmentModel);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                _logger.Debug($"[Appointment Service] Failed to update repeat record with repeat ID = {otRepeatGroup.Master.RepeatID}. Logging Exception.", ex);
                throw ex;
            }
        }

        /// <summary>
        ///  Updates the OT repeat record to be in sync with the OT master appointment.
        /// </summary>
        /// <param name="repeat">The OT repeat record.</param>
        /// <param name="otMasterDetails">The OT master appointment.</param>
        private void UpdateRepeatRecord(tblScheduleRepeat repeat, Schedule otMasterDetails)
        {
            try
            {
                using (IScheduleRepository repository = _appointmentFactory.Invoke())
                {
                    // Copies the master details onto the repeat row, which is then saved so the
                    // repeat record matches the master.
                    _mapper.Map(otMasterDetails, repeat);
                    repository.SaveRepeatRecord(repeat);
                    _logger.Trace($"[OMX] [Appointment Service] Updated repeat record with repeat ID = {repeat.fldScheduleRepeatID}.");
                }
            }
            catch (Exception ex)
            {
                _logger.Debug($"[Appointment Service] Failed to update repeat record with repeat ID = {repeat.fldScheduleRepeatID}. Logging Exception.", ex);
                throw ex;
            }   
        }

        /// <summary>
        /// Deletes the OT appointment with the provided appointment ID.
        /// </summary>
        /// <param name="scheduleID">ID of the appointment to be deleted.</param>
        public void DeleteAppointment(int scheduleID)
        {
            try
            {
                using (IScheduleRepository repository = _appointmentFactory.Invoke())
                {
                    // Looks the row up by ID first, because the repository deletes an entity
                    // rather than an ID. A missing row raises ArgumentException, which the catch
                    // logs and rethrows.
                    Schedule toBeDeleted = repository.Get(db => db.tblSchedules.Where(x => x.fldScheduleID == scheduleID), optimization: _optimization).FirstOrDefault();
                    if (toBeDeleted == null)
                    {
                        throw new ArgumentException($"Error deleting appointment. Appointment with ID {scheduleID} is not found.");
                    }

                    repository.Delete(toBeDeleted);
                    _logger.Trace($"[OMX] [Appointment Service] Deleted appointment with fldScheduleID = {scheduleID}.");
                }
            }
            catch (Exception ex)
            {
                _logger.Debug($"[Appointment Service] Failed to delete appointment with ID = {scheduleID}. Logging Exception.", ex);
                throw ex;
            }
        }

        /// <summary>
        /// Deletes the OT repeating appointments with the provided repeatID. This is a function provided in the DAL.
        /// </summary>
        /// <param name="repeatID">Repeat ID of the repeating appointments to be deleted.</param>
        public void DeleteRepeatAppointments(int repeatID)
        {  //deletes recurring appointments
            try
            {
                using (IScheduleRepository repository = _appointmentFactory.Invoke())
                {
                    // Removes the whole series by repeat ID in one repository call instead of
                    // deleting the occurrences one by one.
                    repository.DeleteRepeatingRecords(repeatID);
                    _logger.Trace($"[OMX] [Appointment Service] OT repeat appointments with repeat ID = {repeatID} have been deleted.");
                }
            }
            catch (Exception ex)
            {
                _logger.Debug($"[Appointment Service] Failed to delete repeat appointments with repeat ID = {repeatID}. Logging Exception.", ex);
                throw ex;
            }
        }
    }
}
