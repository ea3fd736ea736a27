/*
 * Keeps one ReportAutomationJob per automated custom report in a dictionary keyed by report ID. It
 * also creates a CheckReportJobsJob that receives this scheduler. StartAllJobs loads every report
 * with automation enabled, registers and starts a job for each, then starts the check job.
 * StopAllJobs stops them all and drops both references, after which StartAllJobs rebuilds the
 * dictionary. CheckJobsForCustomReport reconciles one report with the dictionary, and generate-now
 * jobs run on their own thread without being tracked.
 */
using System;
using System.Linq;
using Common.Logging;
using AlneBex.Client.Helpers;
using AlneBex.Jobs;
using CustomReportsAutomation.Module.Modules;
using LinqLayer;
using System.Threading;
using CustomReportsAutomation.Module.Services;


namespace CustomReportsAutomation.Module.Jobs
{
    public class ReportAutomationJobScheduler : IReportAutomationJobScheduler
    {
        #region events
        #endregion

        #region private support variables

        #region services

        private readonly ILoggerFactoryAdapter _loggerFactory;
        private readonly ILog _logger;
        private readonly Func<IJob> _jobFactory;
        private readonly ICustomReportsService _customReportsService;
        private readonly ICustomReportAutomationModule _customReportAutomationModule;
        private readonly IEmailService _emailService;
        #endregion

        #region Jobs

        private CheckReportJobsJob _checkReportJobs;

        #endregion

        #region used for multi-instance
        /// <summary>
        /// Holds only scheduled jobs; generate-now jobs are never added, so StopAllJobs and
        /// StopReportAutomationJob do not reach them.
        /// </summary>
        private ThreadSafeDictionary<int, ReportAutomationJob> _reportAutomationJobs = new ThreadSafeDictionary<int, ReportAutomationJob>();

        #endregion
        #endregion

        #region public methods         
        
        #region constructor

        public ReportAutomationJobScheduler(ILoggerFactoryAdapter loggerFactory,
                                   Func<IJob> jobFactory,
                                   ICustomReportsService customReportsService,
                                   ICustomReportAutomationModule customReportAutomationModule,
                                   IEmailService emailService)
        {
            _loggerFactory = loggerFactory;
            _logger = loggerFactory.GetLogger(GetType());

            _jobFactory = jobFactory;
            _customReportsService = customReportsService;
            _customReportAutomationModule = customReportAutomationModule;
            _emailService = emailService;
        }

        #endregion constructor

        #region job management

        public void StartAllJobs()
        {
            _logger.Trace("[Report Automation] [Job Scheduler] Creating report automation jobs.");

            // StopAllJobs sets the dictionary to null, so this recreates it when the scheduler
            // starts again after a stop.
            if (_reportAutomationJobs == null)
            {
                _reportAutomationJobs = new ThreadSafeDictionary<int, ReportAutomationJob>();
            }

            // AutomationEnabled is nullable in the database row, and a null value counts as
            // disabled; ToList runs the query before any job is created.
            foreach (var customReport in _customReportsService.GetCustomReports(db => db.ReportsCustoms.Where(x => x.AutomationEnabled != null && x.AutomationEnabled.Value)).ToList())
            {
                var reportJob = new ReportAutomationJob(_loggerFactory, _jobFactory, _customReportsService, _customReportAutomationModule, _emailService, customReport.CustomReportID, customReport.NextAutomationRunTime);
                _reportAutomationJobs.AddToCollection(customReport.CustomReportID, reportJob);
            }

            // All jobs are registered first and started afterwards, so each started job is already
            // in the dictionary.
            foreach (var syncJob in _reportAutomationJobs)
            {
                syncJob.Value.Start();
            }

            _logger.Trace("[Report Job Scheduler] Creating check report jobs job.");
            _checkReportJobs = new CheckReportJobsJob(_loggerFactory, _jobFactory, _customReportsService, this);
            _checkReportJobs.Start();

            _logger.Trace("[Report Automation] [Job Scheduler] Finished creating sync jobs.");
        }

        public void StartNewReportAutomationJob(int customReportID)
        {
            _logger.Trace($"[Report Automation] [Job Scheduler] Creating new custom report automation job for custom report with ID:{customReportID}.");

            // The lookup, registration and start happen on a new thread, so this method returns
            // before the job is in the dictionary; a check made straight after may not find it
            // yet.
            new Thread(() =>
            {
                var customReport = _customReportsService.GetCustomReports(db => db.ReportsCustoms.Where(x => x.CustomReportID == customReportID)).FirstOrDefault();
                var reportJob = new ReportAutomationJob(_loggerFactory, _jobFactory, _customReportsService, _customReportAutomationModule, _emailService, customReportID, customReport.NextAutomationRunTime);
                _reportAutomationJobs.AddToCollection(customReportID, reportJob);
                // Starts the instance read back from the dictionary by ID rather than the local
                // variable.
                _reportAutomationJobs[customReportID].Start();
            }).Start();
        }

        public void StartGenerateReportNowJob(int customReportID)
        {
            _logger.Trace($"[Report Automation] [Job Scheduler] Creating new generate report now job for custom report with ID:{customReportID}.");

            // Only this thread and the job runner's callbacks reference the job; the scheduler
            // keeps no handle to stop it.
            new Thread(() =>
            {
                var reportJob = new GenerateReportNowJob(_loggerFactory, _jobFactory, _customReportsService, _customReportAutomationModule, _emailService, customReportID);
                reportJob.Start();
            }).Start();
        }

        public void StopAllJobs()
        {
            _logger.Trace("[Report Automation] [Job Scheduler] Canceling all sync jobs.");

            foreach (var reportAutomationJob in _reportAutomationJobs.Values)
            {
                reportAutomationJob.Stop();
            }
            // The check job is stopped after all report jobs, then both references are set to
            // null.
            _checkReportJobs.Stop();

            _reportAutomationJobs = null;
            _checkReportJobs = null;
        }

        public void StopReportAutomationJob(int customReportID)
        {
            _logger.Trace("[Report Automation] [Job Scheduler] Cancel report automation job requested. Checking if there is a custom report automation job to remove.");

            if (_reportAutomationJobs.IsInCollection(customReportID))
            {
                _logger.Trace($"[Report Automation] [Job Scheduler] Canceling report automation job for custom report with ID:{customReportID}");
                // Stop runs before removal, while the job can still be found by ID.
                _reportAutomationJobs[customReportID].Stop();
                _reportAutomationJobs.RemoveFromCollection(customReportID);
            }
        }

        public void CheckJobsForCustomReport(CustomReports customReport)
        {
            var customReportID = customReport.CustomReportID;

            // Three cases: an enabled report without a job gets one started, and a disabled report
            // with a job has it stopped and removed. Any other combination, such as an enabled
            // report whose job already exists, changes nothing.
            if (customReport.AutomationEnabled && !_reportAutomationJobs.IsInCollection(customReportID))
            {
                //Need to start new report automation job
                _logger.Trace($"[Report Job Scheduler] Creating automated report job for custom report with ID: {customReportID}.");
                StartNewReportAutomationJob(customReportID);
            }
            else if (!customReport.AutomationEnabled && _reportAutomationJobs.IsInCollection(customReportID))
            {
                //Need to stop report automation job          
                _logger.Trace($"[Report Job Scheduler] Stopping automated report job for custom report with ID: {customReportID}.");
                StopReportAutomationJob(customReportID);
            }
        }

        #endregion        
        
        #endregion
    }
}
