using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Exchange.WebServices.Data;
using LinqLayer;
using AlroLor.Module.Models;

namespace AlroLor.Module.Services
{
    /// <summary>The appointments (tblSchedules) and repeat records the calendar sync reads and writes.</summary>
    public interface IAppointmentService
    {
        List<AppointmentModel> GetAppointments(System.Linq.Expressions.Expression<Func<PelriNorDataContext, IQueryable<tblSchedule>>> query);

        int CreateAppointment(EmployeeModel employee, string contactName);

        tblScheduleRepeat CreateRepeatRecord();

        RepeatingGroup CreateRepeatingOTAppointments(EmployeeModel employee, string contactName, tblScheduleRepeat newRepeatRecord, EWSAppointmentModel ewsMasterAppointment, List<EWSRecurrenceException> ewsExceptions);

        void UpdateAppointment(int appointmentID, Object appointmentDetails, OMXUtility.AppointmentType appointmentType);

        void UpdateRepeatingGroup(ExchangeService exchangeService, EmployeeModel employee, string contactName, RepeatingGroup otRepeatGroup, EWSAppointmentModel ewsMasterAppointment, List<EWSRecurrenceException> ewsExceptions);

        void DeleteAppointment(int scheduleID);

        void DeleteRepeatAppointments(int repeatID);
    }
}
