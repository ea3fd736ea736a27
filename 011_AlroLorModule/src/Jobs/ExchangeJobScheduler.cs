using System;
using System.Linq;
using AutoMapper;
using Common.Logging;
using AlneBex.Client.Transport;
using AlneBex.DAL.Repositories;
using AlneBex.Jobs;
using AlroLor.Module.EWS_Modules;
using AlroLor.Module.Services;

namespace AlroLor.Module.Jobs
{
    /// <summary>
    /// Holds the status check job and each employee's contact, calendar, mail and task sync jobs.
    /// At start every current employee's enabled syncs start; the desktop starts and stops them
    /// afterwards through the transport handler.
    /// </summary>
    public class ExchangeJobScheduler : IExchangeJobScheduler
    {
        private readonly ILoggerFactoryAdapter _loggerFactory;
        private readonly ILog _logger;
        private readonly Func<IJob> _jobFactory;
        private readonly IEmployeeService _employeeService;
        private readonly IExchangeServiceManagement _exchangeServiceManagement;
        private readonly ITransportListener _transportListener;
        private readonly IMapper _mapper;
        private readonly Func<IExchangeCalendarModule> _calendarModuleFactory;
        private readonly IDocumentService _documentService;
        private readonly Func<IContactRepository> _contactFactory;
        private readonly Func<IAlternateRepository> _alternateFactory;
        private readonly Func<IDependentRepository> _dependentFactory;

        private CheckEmployeesExchangeAuthenticationJob _checkEmployeesExchangeAuthenticationJob;
        private readonly ThreadSafeDictionary<int, ContactSyncJob> _contactSyncJobs = new ThreadSafeDictionary<int, ContactSyncJob>();
        private readonly ThreadSafeDictionary<int, CalendarSyncJob> _calendarSyncJobs = new ThreadSafeDictionary<int, CalendarSyncJob>();
        private readonly ThreadSafeDictionary<int, MailSyncJob> _mailSyncJobs = new ThreadSafeDictionary<int, MailSyncJob>();
        private readonly ThreadSafeDictionary<int, TaskSyncJob> _taskSyncJobs = new ThreadSafeDictionary<int, TaskSyncJob>();

        public ExchangeJobScheduler(ILoggerFactoryAdapter loggerFactory, Func<IJob> jobFactory, IEmployeeService employeeService, IExchangeServiceManagement exchangeServiceManagement,
            ITransportListener transportListener, IMapper mapper, Func<IExchangeCalendarModule> calendarModuleFactory, IDocumentService documentService,
            Func<IContactRepository> contactFactory, Func<IAlternateRepository> alternateFactory, Func<IDependentRepository> dependentFactory)
        {
            _loggerFactory = loggerFactory;
            _logger = loggerFactory.GetLogger(GetType());
            _jobFactory = jobFactory;
            _employeeService = employeeService;
            _exchangeServiceManagement = exchangeServiceManagement;
            _transportListener = transportListener;
            _mapper = mapper;
            _calendarModuleFactory = calendarModuleFactory;
            _documentService = documentService;
            _contactFactory = contactFactory;
            _alternateFactory = alternateFactory;
            _dependentFactory = dependentFactory;
        }

        public void StartAllJobs()
        {
            _logger.Trace("[OMX] [Job Scheduler] Starting the Exchange status check and the enabled sync jobs.");
            _checkEmployeesExchangeAuthenticationJob = new CheckEmployeesExchangeAuthenticationJob(_loggerFactory, _jobFactory, _employeeService, _exchangeServiceManagement, _transportListener);
            _checkEmployeesExchangeAuthenticationJob.Start();

            foreach (var employee in _employeeService.GetEmployees(x => x.Current && !string.IsNullOrWhiteSpace(x.ExchangeUserLogin)))
            {
                if (employee.ExchangeContactSyncEnabled) StartNewContactSyncJob(employee.EmployeeID);
                if (employee.ExchangeCalendarSyncEnabled) StartNewCalendarSyncJob(employee.EmployeeID);
                if (employee.ExchangeMailSyncEnabled) StartNewMailSyncJob(employee.EmployeeID);
                if (employee.ExchangeTaskSyncEnabled) StartNewTaskSyncJob(employee.EmployeeID);
            }
        }

        public void StopAllJobs()
        {
            _logger.Trace("[OMX] [Job Scheduler] Stopping all Exchange jobs.");
            StopCheckEmployeesExchangeAuthenticationJob();
            foreach (var employeeID in _contactSyncJobs.Keys.Union(_calendarSyncJobs.Keys).Union(_mailSyncJobs.Keys).Union(_taskSyncJobs.Keys).ToList())
            {
                StopAllJobs(employeeID);
            }
        }

        public void StopCheckEmployeesExchangeAuthenticationJob()
        {
            _checkEmployeesExchangeAuthenticationJob?.Stop();
        }

        public bool IsCheckEmployeesExchangeAuthenticationJobRunning()
        {
            return _checkEmployeesExchangeAuthenticationJob?.IsJobCurrentlyRunning ?? false;
        }

        public bool HasCheckEmployeesExchangeAuthenticationJobStarted()
        {
            return _checkEmployeesExchangeAuthenticationJob?.HasJobStarted ?? false;
        }

        public void StartNewContactSyncJob(int employeeID)
        {
            Replace(_contactSyncJobs, employeeID, new ContactSyncJob(_loggerFactory, _jobFactory, employeeID, _employeeService, _exchangeServiceManagement, _mapper,
                _contactFactory, _alternateFactory, _dependentFactory));
        }

        public void StopContactSyncJob(int employeeID) => Stop(_contactSyncJobs, employeeID);

        public void StartNewCalendarSyncJob(int employeeID)
        {
            Replace(_calendarSyncJobs, employeeID, new CalendarSyncJob(_loggerFactory, _jobFactory, employeeID, _employeeService, _exchangeServiceManagement,
                _calendarModuleFactory(), _transportListener));
        }

        public void StopCalendarSyncJob(int employeeID) => Stop(_calendarSyncJobs, employeeID);

        public void StartNewMailSyncJob(int employeeID)
        {
            Replace(_mailSyncJobs, employeeID, new MailSyncJob(_loggerFactory, _jobFactory, employeeID, _employeeService, _exchangeServiceManagement, _documentService, _transportListener));
        }

        public void StopMailSyncJob(int employeeID) => Stop(_mailSyncJobs, employeeID);

        public void StartNewTaskSyncJob(int employeeID)
        {
            Replace(_taskSyncJobs, employeeID, new TaskSyncJob(_loggerFactory, _jobFactory, employeeID, _employeeService, _exchangeServiceManagement));
        }

        public void StopTaskSyncJob(int employeeID) => Stop(_taskSyncJobs, employeeID);

        public void StopAllJobs(int employeeID)
        {
            StopContactSyncJob(employeeID);
            StopCalendarSyncJob(employeeID);
            StopMailSyncJob(employeeID);
            StopTaskSyncJob(employeeID);
        }

        private void Replace<T>(ThreadSafeDictionary<int, T> jobs, int employeeID, T job) where T : ExchangeJob
        {
            Stop(jobs, employeeID);
            _logger.Trace(string.Format("[OMX] [Job Scheduler] Starting {0} for employee with ID = {1}.", typeof(T).Name, employeeID));
            jobs.AddToCollection(employeeID, job);
            job.Start();
        }

        private void Stop<T>(ThreadSafeDictionary<int, T> jobs, int employeeID) where T : ExchangeJob
        {
            if (jobs.TryGetValue(employeeID, out var job))
            {
                _logger.Trace(string.Format("[OMX] [Job Scheduler] Stopping {0} for employee with ID = {1}.", typeof(T).Name, employeeID));
                jobs.RemoveFromCollection(employeeID);
                job.Stop();
            }
        }
    }
}
