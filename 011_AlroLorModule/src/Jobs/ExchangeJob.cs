using System;
using Common.Logging;
using Microsoft.Exchange.WebServices.Data;
using AlneBex.Jobs;
using AlroLor.Module.Models;
using AlroLor.Module.Services;

namespace AlroLor.Module.Jobs
{
    /// <summary>
    /// A job on the service's job queue that runs at once when started, then again
    /// OMXUtility.syncJobIntervalMinutes after each run ends, until it is stopped.
    /// </summary>
    public abstract class ExchangeJob
    {
        protected readonly ILog _logger;
        private readonly Func<IJob> _jobFactory;
        private IJob _job;
        private DateTime _nextJobRunTime;
        protected readonly string _syncJobName;

        protected ExchangeJob(ILoggerFactoryAdapter loggerFactory, Func<IJob> jobFactory, string syncJobName)
        {
            _logger = loggerFactory.GetLogger(GetType());
            _jobFactory = jobFactory;
            _syncJobName = syncJobName;
            _nextJobRunTime = OMXUtility.nullDate;
        }

        public bool IsJobCurrentlyRunning { get; private set; }

        public bool HasJobStarted { get; private set; }

        public void Start()
        {
            _logger.Trace(string.Format("[OMX] [{0}] Creating job.", _syncJobName));
            var job = _jobFactory();
            _job = job;
            job.SetName(_syncJobName)
                .ExecuteOnCondition(() => DateTime.Now >= _nextJobRunTime)
                .SetWork(() =>
                {
                    IsJobCurrentlyRunning = true;
                    Run();
                })
                .OnFaulted(task =>
                {
                    _logger.Debug(string.Format("[OMX] [{0}] Job faulted unexpectedly.", _syncJobName), task.Exception);
                })
                .OnAnyResult(task =>
                {
                    IsJobCurrentlyRunning = false;
                    if (job.Canceled)
                    {
                        _logger.Trace(string.Format("[OMX] [{0}] Job canceled.", _syncJobName));
                        HasJobStarted = false;
                    }
                    else
                    {
                        _nextJobRunTime = DateTime.Now.AddMinutes(OMXUtility.syncJobIntervalMinutes);
                        _logger.Trace(string.Format("[OMX] [{0}] Next job run time is at {1} local time.", _syncJobName, _nextJobRunTime));
                        job.Enqueue();
                    }
                })
                .Enqueue();
            HasJobStarted = true;
        }

        /// <summary>A waiting job ends at once; a running one finishes its pass and does not run again.</summary>
        public void Stop()
        {
            _logger.Trace(string.Format("[OMX] [{0}] Cancel requested.", _syncJobName));
            _job?.Cancel();
        }

        protected abstract void Run();
    }

    /// <summary>A sync job for one employee's mailbox; each pass starts with a connection test.</summary>
    public abstract class EmployeeSyncJob : ExchangeJob
    {
        protected readonly int _employeeID;
        protected readonly IEmployeeService _employeeService;
        protected readonly IExchangeServiceManagement _exchangeServiceManagement;

        protected EmployeeSyncJob(ILoggerFactoryAdapter loggerFactory, Func<IJob> jobFactory, string syncJobName, int employeeID,
            IEmployeeService employeeService, IExchangeServiceManagement exchangeServiceManagement)
            : base(loggerFactory, jobFactory, string.Format("{0} {1}", syncJobName, employeeID))
        {
            _employeeID = employeeID;
            _employeeService = employeeService;
            _exchangeServiceManagement = exchangeServiceManagement;
        }

        /// <summary>
        /// The employee's mailbox service, or null (the failed status saved with the employee) when
        /// the employee is gone or the connection fails.
        /// </summary>
        protected ExchangeService Connect(out EmployeeModel employee)
        {
            employee = _employeeService.GetEmployee(x => x.EmployeeID == _employeeID);
            if (employee == null)
            {
                _logger.Debug(string.Format("[OMX] [{0}] Employee not found.", _syncJobName));
                return null;
            }
            var credentials = _exchangeServiceManagement.AssembleEmployeeLoginCredentials(employee);
            var status = _exchangeServiceManagement.CreateExchangeServiceForEmployee(employee, credentials);
            employee.ExchangeAuthenticationStatus = (int)status;
            if (status != OMXUtility.OMXAuthenticationStatus.Success)
            {
                _logger.Debug(string.Format("[OMX] [{0}] Cannot connect to Exchange: {1}.", _syncJobName, status));
                _employeeService.UpdateEmployee(employee);
                return null;
            }
            return _exchangeServiceManagement.exchangeServices[_employeeID].EmployeeExchangeService;
        }
    }
}
