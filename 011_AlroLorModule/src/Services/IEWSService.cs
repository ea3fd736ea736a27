using System;
using System.Collections.Generic;
using Microsoft.Exchange.WebServices.Data;
using AlroLor.Module.Models;

namespace AlroLor.Module.Services
{
    /// <summary>
    /// The calendar sync's calls on an employee's mailbox. A folder is given as its ID, or as the
    /// unique ID string kept in the employee's settings.
    /// </summary>
    public interface IEWSService
    {
        PullSubscription CreatePullSubscription(ExchangeService exchangeService, List<FolderId> folderIds, string watermark, EventType[] eventTypes);

        List<ItemEvent> GetSubscriptionEvents(PullSubscription subscription);

        List<EWSAppointmentModel> GetEWSAppointments(ExchangeService exchangeService, FolderId folderId, SearchFilter searchFilter);

        List<EWSAppointmentModel> GetEWSRecurringAppointments(ExchangeService exchangeService, FolderId folderId, DateTime from, DateTime to);

        EWSAppointmentModel GetEWSAppointment(ExchangeService exchangeService, string uniqueID);

        EWSAppointmentModel GetEWSMasterAppointment(ExchangeService exchangeService, string uniqueID);

        int GetNumberOfOccurrences(ExchangeService exchangeService, FolderId folderId, string masterUniqueID);

        int GetNumberOfOccurrences(ExchangeService exchangeService, string folderUniqueID, string masterUniqueID);

        List<EWSRecurrenceException> GetEWSRecurrenceExceptionsWithUniqueID(ExchangeService exchangeService, string masterUniqueID);

        EWSAppointmentModel GetLastRemainingOccurrence(EWSAppointmentModel ewsMasterAppointment, List<EWSRecurrenceException> ewsExceptions, ExchangeService exchangeService, string folderUniqueID);

        string CreateNewEWSAppointment(ExchangeService exchangeService, FolderId folderId, object appointment, OMXUtility.AppointmentType appointmentType);

        string CreateNewEWSAppointment(ExchangeService exchangeService, string folderUniqueID, object appointment, OMXUtility.AppointmentType appointmentType);

        string CreateNewEWSAppointmentSeries(ExchangeService exchangeService, FolderId folderId, RepeatingGroup repeatingGroup);

        void UpdateEWSAppointmentSeries(ExchangeService exchangeService, FolderId folderId, RepeatingGroup repeatingGroup, string masterUniqueID);

        void UpdateEWSAppointment(ExchangeService exchangeService, FolderId folderId, string uniqueID, AppointmentModel otAppointment);

        void SetEWSAppointmentOTLinkID(ExchangeService exchangeService, string uniqueID, string otLinkID);

        void DeleteEWSAppointment(ExchangeService exchangeService, string uniqueID);
    }
}
