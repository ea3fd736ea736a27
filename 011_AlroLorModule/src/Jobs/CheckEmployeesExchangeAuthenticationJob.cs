using System;
using Common.Logging;
using AlneBex.Client.Transport;
using AlneBex.Jobs;
using AlneBex.ServiceModel.Transport;
using AlneBex.ServiceModel.Transport.OMX.ToClient;
using AlroLor.Module.Jobs.Job_Interfaces;
using AlroLor.Module.Services;

namespace AlroLor.Module.Jobs
{
    /// <summary>
    /// Tests the mailbox connection of every current employee with an Exchange sign-in. The result
    /// is the cached status the transport handler answers with; it is saved with the employee, and
    /// the desktops are told when it changed.
    /// </summary>
    public class CheckEmployeesExchangeAuthenticationJob : ExchangeJob, ICheckEmployeesExchangeAuthenticationJob
    {
        private readonly IEmployeeService _employeeService;
        private readonly IExchangeServiceManagement _exchangeServiceManagement;
        private readonly ITransportListener _transportListener;

        public CheckEmployeesExchangeAuthenticationJob(ILoggerFactoryAdapter loggerFactory, Func<IJob> jobFactory, IEmployeeService employeeService,
            IExchangeServiceManagement exchangeServiceManagement, ITransportListener transportListener)
            : base(loggerFactory, jobFactory, "CheckEmployeesExchangeAuthenticationJob")
        {
            _employeeService = employeeService;
            _exchangeServiceManagement = exchangeServiceManagement;
            _transportListener = transportListener;
        }

        protected override void Run() => CheckEmployeesAuthenticationTask();

        public void CheckEmployeesAuthenticationTask()
        {
            foreach (var employee in _employeeService.GetEmployees(x => x.Current && !string.IsNullOrWhiteSpace(x.ExchangeUserLogin)))
            {
                try
                {
                    var credentials = _exchangeServiceManagement.AssembleEmployeeLoginCredentials(employee);
                    var status = (int)_exchangeServiceManagement.CreateExchangeServiceForEmployee(employee, credentials);
                    var changed = status != employee.ExchangeAuthenticationStatus;
                    employee.ExchangeAuthenticationStatus = status;
                    _employeeService.UpdateEmployee(employee);
                    if (changed)
                    {
                        _logger.Trace(string.Format("[OMX] [{0}] Exchange status of employee with ID = {1} is now {2}.", _syncJobName, employee.EmployeeID, (OMXUtility.OMXAuthenticationStatus)status));
                        _transportListener.EnqueueMessage(new TransportMessage<RefreshAuthenticationStatusMessage>
                        {
                            To = TransportClientType.OutlookTime,
                            Message = new RefreshAuthenticationStatusMessage { employeeID = employee.EmployeeID, AuthenticationStatus = status },
                        });
                    }
                }
                catch (Exception ex)
                {
                    _logger.Debug(string.Format("[OMX] [{0}] Failed to check the Exchange connection of employee with ID = {1}.", _syncJobName, employee.EmployeeID), ex);
                }
            }
        }
    }
}
