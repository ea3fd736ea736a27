using System;
using System.Collections.Generic;
using System.Linq;
using AutoMapper;
using Common.Logging;
using LinqLayer;
using AlroLor.Module.Models;

namespace AlroLor.Module.Services
{
    /// <summary>
    /// Employees through LinqLayer's EmployeeManager. Only the connection and sync state is written
    /// back; the sync settings are the desktop's to change.
    /// </summary>
    public class EmployeeService : IEmployeeService
    {
        private readonly ILog _logger;
        private readonly IMapper _mapper;

        public EmployeeService(ILoggerFactoryAdapter loggerFactory, IMapper mapper)
        {
            _logger = loggerFactory.GetLogger(GetType());
            _mapper = mapper;
        }

        public EmployeeModel GetEmployee(Func<EmployeeModel, bool> predicate)
        {
            return GetEmployees(predicate).FirstOrDefault();
        }

        public List<EmployeeModel> GetEmployees(Func<EmployeeModel, bool> predicate)
        {
            using (var employees = new EmployeeManager(Load_Type.Quick))
            {
                return employees.LoadQuery(db => db.tblEmployees).Select(x => _mapper.Map<EmployeeModel>(x)).Where(predicate).ToList();
            }
        }

        public void UpdateEmployee(EmployeeModel employee)
        {
            using (var employees = new EmployeeManager(employee.EmployeeID))
            {
                var record = employees.First();
                record.ExchangeServerURL = employee.ExchangeServerURL;
                record.ExchangeUserOAuthToken = employee.ExchangeUserOAuthToken;
                record.ExchangeUserOAuthExpirationDate = employee.ExchangeUserOAuthExpirationDate;
                record.ExchangeUserUniqueID = employee.ExchangeUserUniqueID;
                record.ExchangeAuthenticationStatus = employee.ExchangeAuthenticationStatus;
                // The caller's copy may predate another job's save: a sync date (with its watermark)
                // is written only when it is later than the saved one.
                if (employee.ExchangeContactLastSyncDate > record.ExchangeContactLastSyncDate)
                {
                    record.ExchangeContactSyncWatermark = employee.ExchangeContactSyncWatermark;
                    record.ExchangeContactLastSyncDate = employee.ExchangeContactLastSyncDate;
                }
                if (employee.ExchangeAppointmentLastSyncDate > record.ExchangeAppointmentLastSyncDate)
                {
                    record.ExchangeCalendarSyncWaterMark = employee.ExchangeCalendarSyncWaterMark;
                    record.ExchangeAppointmentLastSyncDate = employee.ExchangeAppointmentLastSyncDate;
                }
                if (employee.ExchangeMailLastSyncDate > record.ExchangeMailLastSyncDate) record.ExchangeMailLastSyncDate = employee.ExchangeMailLastSyncDate;
                if (employee.ExchangeTaskLastSyncDate > record.ExchangeTaskLastSyncDate) record.ExchangeTaskLastSyncDate = employee.ExchangeTaskLastSyncDate;
                employees.Save(record);
                _logger.Trace($"[OMX] [Employee Service] Saved the Exchange state of employee with ID = {employee.EmployeeID}.");
            }
        }
    }
}
