using System;
using System.Collections.Generic;
using System.Linq;
using AutoMapper;
using Common.Logging;
using Microsoft.Exchange.WebServices.Data;
using AlroLor.Module.Models;
using AlroLor.Module.Utilities;

namespace AlroLor.Module.Services
{
    /// <summary>
    /// The calendar sync's calls on a mailbox. Items written here carry the database link in the
    /// "OT Link ID" property; nothing sends invitations or cancellations.
    /// </summary>
    public class EWSService : IEWSService
    {
        private const int PageSize = 100;
        private readonly ILog _logger;
        private readonly IMapper _mapper;

        public EWSService(ILoggerFactoryAdapter loggerFactory, IMapper mapper)
        {
            _logger = loggerFactory.GetLogger(GetType());
            _mapper = mapper;
        }

        public PullSubscription CreatePullSubscription(ExchangeService exchangeService, List<FolderId> folderIds, string watermark, EventType[] eventTypes)
        {
            return exchangeService.SubscribeToPullNotifications(folderIds, OMXUtility.pullSubscriptionTimeout, watermark, eventTypes);
        }

        public List<ItemEvent> GetSubscriptionEvents(PullSubscription subscription)
        {
            var events = new List<ItemEvent>();
            do
            {
                events.AddRange(subscription.GetEvents().ItemEvents);
            }
            while (subscription.MoreEventsAvailable);
            return events;
        }

        public List<EWSAppointmentModel> GetEWSAppointments(ExchangeService exchangeService, FolderId folderId, SearchFilter searchFilter)
        {
            var appointments = new List<EWSAppointmentModel>();
            var view = new ItemView(PageSize);
            FindItemsResults<Item> results;
            do
            {
                results = exchangeService.FindItems(folderId, searchFilter, view);
                appointments.AddRange(results.Items.OfType<Appointment>().Select(ToModel));
                view.Offset += PageSize;
            }
            while (results.MoreAvailable);
            return appointments;
        }

        /// <summary>The occurrences and changed occurrences of series from the first day to the end of the last.</summary>
        public List<EWSAppointmentModel> GetEWSRecurringAppointments(ExchangeService exchangeService, FolderId folderId, DateTime from, DateTime to)
        {
            return exchangeService.FindAppointments(folderId, new CalendarView(from, to.Date.AddDays(1)))
                .Where(x => x.AppointmentType != AppointmentType.Single).Select(ToModel).ToList();
        }

        /// <summary>An occurrence or changed occurrence comes with its series' pattern.</summary>
        public EWSAppointmentModel GetEWSAppointment(ExchangeService exchangeService, string uniqueID)
        {
            var appointment = Appointment.Bind(exchangeService, new ItemId(uniqueID));
            var model = ToModel(appointment);
            if (appointment.AppointmentType == AppointmentType.Occurrence || appointment.AppointmentType == AppointmentType.Exception)
            {
                var master = Appointment.BindToRecurringMaster(exchangeService, appointment.Id);
                model.Recurrence = master.Recurrence;
                model.FirstOccurrence = master.FirstOccurrence;
                model.DeletedOccurrences = master.DeletedOccurrences;
            }
            return model;
        }

        public EWSAppointmentModel GetEWSMasterAppointment(ExchangeService exchangeService, string uniqueID)
        {
            return ToModel(Appointment.BindToRecurringMaster(exchangeService, new ItemId(uniqueID)));
        }

        /// <summary>
        /// Every occurrence of the series, deleted ones included; a series with no end is counted as
        /// far ahead as the database fills it (31 days for daily series, 366 for others).
        /// </summary>
        public int GetNumberOfOccurrences(ExchangeService exchangeService, FolderId folderId, string masterUniqueID)
        {
            var master = GetEWSMasterAppointment(exchangeService, masterUniqueID);
            if (master.Recurrence.NumberOfOccurrences.HasValue)
            {
                return master.Recurrence.NumberOfOccurrences.Value;
            }
            var pattern = OMXUtility.GetOTRecurrenceModel(master);
            var last = master.Recurrence.EndDate ?? DateTime.Now.Date.AddDays(pattern.RecurrenceType == RecurrenceModel.RecurType.rcDaily ? 31 : 366);
            while (pattern.GetNext() <= last)
            {
                pattern.AddMissingOccurrence();
            }
            return pattern.Occurrences;
        }

        public int GetNumberOfOccurrences(ExchangeService exchangeService, string folderUniqueID, string masterUniqueID)
        {
            return GetNumberOfOccurrences(exchangeService, Folder(folderUniqueID), masterUniqueID);
        }

        public List<EWSRecurrenceException> GetEWSRecurrenceExceptionsWithUniqueID(ExchangeService exchangeService, string masterUniqueID)
        {
            var master = Appointment.BindToRecurringMaster(exchangeService, new ItemId(masterUniqueID));
            var exceptions = (master.DeletedOccurrences ?? Enumerable.Empty<DeletedOccurrenceInfo>())
                .Select(x => new EWSRecurrenceException { OriginalDate = x.OriginalStart, IsDeleted = true }).ToList();
            exceptions.AddRange((master.ModifiedOccurrences ?? Enumerable.Empty<OccurrenceInfo>())
                .Select(x => new EWSRecurrenceException { OriginalDate = x.OriginalStart, IsDeleted = false, Appointment = Appointment.Bind(exchangeService, x.ItemId) }));
            return exceptions;
        }

        /// <summary>The one occurrence of a series with all others deleted, as a single appointment.</summary>
        public EWSAppointmentModel GetLastRemainingOccurrence(EWSAppointmentModel ewsMasterAppointment, List<EWSRecurrenceException> ewsExceptions, ExchangeService exchangeService, string folderUniqueID)
        {
            var pattern = OMXUtility.GetOTRecurrenceModel(ewsMasterAppointment);
            for (var i = 0; i < ewsMasterAppointment.NumberOfOccurrences; i++)
            {
                var date = pattern.GetNext();
                pattern.AddMissingOccurrence();
                var exception = ewsExceptions.FirstOrDefault(x => x.OriginalDate.Date == date);
                if (exception != null && exception.IsDeleted)
                {
                    continue;
                }
                var remaining = exception != null ? ToModel(exception.Appointment) : Copy(ewsMasterAppointment, date.Time(pattern.TimeOfDay));
                remaining.AppointmentType = AppointmentType.Single;
                remaining.Recurrence = null;
                return remaining;
            }
            throw new InvalidOperationException("Every occurrence of the series is deleted.");
        }

        public string CreateNewEWSAppointment(ExchangeService exchangeService, FolderId folderId, object appointment, OMXUtility.AppointmentType appointmentType)
        {
            var ewsAppointment = new Appointment(exchangeService);
            Fill(ewsAppointment, appointment, appointmentType);
            ewsAppointment.Save(folderId, SendInvitationsMode.SendToNone);
            _logger.Trace($"[OMX] [EWS Service] Created appointment starting {ewsAppointment.Start} in the mailbox.");
            return ewsAppointment.Id.UniqueId;
        }

        public string CreateNewEWSAppointment(ExchangeService exchangeService, string folderUniqueID, object appointment, OMXUtility.AppointmentType appointmentType)
        {
            return CreateNewEWSAppointment(exchangeService, Folder(folderUniqueID), appointment, appointmentType);
        }

        public string CreateNewEWSAppointmentSeries(ExchangeService exchangeService, FolderId folderId, RepeatingGroup repeatingGroup)
        {
            var master = new Appointment(exchangeService);
            FillSeries(master, repeatingGroup);
            master.Save(folderId, SendInvitationsMode.SendToNone);
            ApplyOccurrences(exchangeService, master.Id.UniqueId, repeatingGroup.RecurrenceModel);
            _logger.Trace($"[OMX] [EWS Service] Created series for repeat ID {repeatingGroup.Master.RepeatID} in the mailbox.");
            return master.Id.UniqueId;
        }

        public void UpdateEWSAppointmentSeries(ExchangeService exchangeService, FolderId folderId, RepeatingGroup repeatingGroup, string masterUniqueID)
        {
            var master = Appointment.BindToRecurringMaster(exchangeService, new ItemId(masterUniqueID));
            FillSeries(master, repeatingGroup);
            master.Update(ConflictResolutionMode.AlwaysOverwrite, SendInvitationsOrCancellationsMode.SendToNone);
            ApplyOccurrences(exchangeService, master.Id.UniqueId, repeatingGroup.RecurrenceModel);
        }

        public void UpdateEWSAppointment(ExchangeService exchangeService, FolderId folderId, string uniqueID, AppointmentModel otAppointment)
        {
            var appointment = Appointment.Bind(exchangeService, new ItemId(uniqueID));
            Fill(appointment, otAppointment, OMXUtility.AppointmentType.OTAppointmentModel);
            appointment.Update(ConflictResolutionMode.AlwaysOverwrite, SendInvitationsOrCancellationsMode.SendToNone);
        }

        public void SetEWSAppointmentOTLinkID(ExchangeService exchangeService, string uniqueID, string otLinkID)
        {
            var appointment = Appointment.Bind(exchangeService, new ItemId(uniqueID));
            appointment.SetExtendedProperty(OMXUtility.extendedPropertyOTLinkID, otLinkID);
            appointment.Update(ConflictResolutionMode.AlwaysOverwrite, SendInvitationsOrCancellationsMode.SendToNone);
        }

        public void DeleteEWSAppointment(ExchangeService exchangeService, string uniqueID)
        {
            Appointment.Bind(exchangeService, new ItemId(uniqueID)).Delete(DeleteMode.HardDelete, SendCancellationsMode.SendToNone);
        }

        private EWSAppointmentModel ToModel(Appointment appointment) => _mapper.Map<EWSAppointmentModel>(appointment);

        private static FolderId Folder(string folderUniqueID) => string.IsNullOrEmpty(folderUniqueID) ? new FolderId(WellKnownFolderName.Calendar) : new FolderId(folderUniqueID);

        private static EWSAppointmentModel Copy(EWSAppointmentModel master, DateTime start)
        {
            return new EWSAppointmentModel
            {
                Subject = master.Subject, Body = master.Body, Location = master.Location, IsAllDayEvent = master.IsAllDayEvent, OTLinkID = master.OTLinkID,
                Start = start, End = start + master.Duration, Duration = master.Duration, LastModifiedTime = master.LastModifiedTime,
            };
        }

        private static void Fill(Appointment target, object appointment, OMXUtility.AppointmentType appointmentType)
        {
            if (appointmentType == OMXUtility.AppointmentType.OTAppointmentModel)
            {
                var ot = (AppointmentModel)appointment;
                target.Subject = OMXUtility.GetEWSSubject(ot);
                target.Start = ot.ScheduleBegin;
                target.End = ot.ScheduleEnd;
                target.IsAllDayEvent = ot.IsAllDay;
                target.Body = new MessageBody(ot.Notes);
                target.SetExtendedProperty(OMXUtility.extendedPropertyOTLinkID, ot.OTLinkID);
            }
            else
            {
                var ews = (EWSAppointmentModel)appointment;
                target.Subject = ews.Subject;
                target.Start = ews.Start;
                target.End = ews.End;
                target.IsAllDayEvent = ews.IsAllDayEvent;
                target.Location = ews.Location;
                target.Body = new MessageBody(ews.Body);
                if (!string.IsNullOrEmpty(ews.OTLinkID))
                {
                    target.SetExtendedProperty(OMXUtility.extendedPropertyOTLinkID, ews.OTLinkID);
                }
            }
        }

        private static void FillSeries(Appointment master, RepeatingGroup repeatingGroup)
        {
            var pattern = repeatingGroup.RecurrenceModel;
            var details = new AppointmentModel { ContactID = repeatingGroup.Master.ContactID, DisplayAs = repeatingGroup.Master.DisplayAs };
            master.Subject = OMXUtility.GetEWSSubject(details);
            master.Body = new MessageBody(repeatingGroup.Master.Notes);
            master.IsAllDayEvent = repeatingGroup.Master.IsAllDay;
            master.Start = pattern.PatternStart.Time(pattern.TimeOfDay);
            master.End = master.Start.AddMinutes(pattern.Duration);
            master.Recurrence = OMXUtility.GetEWSRecurrence(pattern);
            master.SetExtendedProperty(OMXUtility.extendedPropertyOTLinkID, "OTRpeatApt-" + repeatingGroup.Master.RepeatID);
        }

        /// <summary>Deletes the occurrences the database series lacks and moves those it holds at other times.</summary>
        private static void ApplyOccurrences(ExchangeService exchangeService, string masterUniqueID, RecurrenceModel pattern)
        {
            var master = Appointment.Bind(exchangeService, new ItemId(masterUniqueID));
            var alreadyDeleted = (master.DeletedOccurrences ?? Enumerable.Empty<DeletedOccurrenceInfo>()).Select(x => x.OriginalStart.Date).ToList();
            var index = 0;
            foreach (var date in pattern.Dates)
            {
                index++;
                var ot = pattern.GetOccurrence(date);
                if (alreadyDeleted.Contains(date))
                {
                    continue;
                }
                if (ot == null)
                {
                    Appointment.BindToOccurrence(exchangeService, master.Id, index).Delete(DeleteMode.HardDelete, SendCancellationsMode.SendToNone);
                }
                else if (ot.ScheduleBegin != date.Time(pattern.TimeOfDay) || ot.Duration != pattern.Duration)
                {
                    var occurrence = Appointment.BindToOccurrence(exchangeService, master.Id, index);
                    occurrence.Start = ot.ScheduleBegin;
                    occurrence.End = ot.ScheduleEnd;
                    occurrence.Update(ConflictResolutionMode.AlwaysOverwrite, SendInvitationsOrCancellationsMode.SendToNone);
                }
            }
        }
    }
}
