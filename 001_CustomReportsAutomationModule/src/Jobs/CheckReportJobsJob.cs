using System;
using System.Diagnostics;
using System.Linq;
using AlneBex.Jobs;
using Common.Logging;
using CustomReportsAutomation.Module.Services;

namespace CustomReportsAutomation.Module.Jobs
{
    /// <summary>
    /// Every ten minutes brings the scheduler's report jobs in line with each report's
    /// AutomationEnabled flag (a report switched on or off while no toggle message reached the
    /// service); re-enqueues itself until canceled.
    /// </summary>
    public class CheckReportJobsJob
    {
        private static readonly TimeSpan CheckInterval = TimeSpan.FromMinutes(10);

        private readonly ILog _logger;
        private readonly Func<IJob> _jobFactory;
        private readonly ICustomReportsService _customReportsService;
        private readonly IReportAutomationJobScheduler _reportAutomationJobScheduler;
        private readonly Stopwatch _runtimeTimer = new Stopwatch();
        private readonly string _syncJobName = "CheckReportJobsJob";
        private IJob _checkReportJobsJob;
        private DateTime _nextJobRunTime;

        public CheckReportJobsJob(ILoggerFactoryAdapter loggerFactory,
                                  Func<IJob> jobFactory,
                                  ICustomReportsService customReportsService,
                                  IReportAutomationJobScheduler reportAutomationJobScheduler)
        {
            _logger = loggerFactory.GetLogger(GetType());
            _jobFactory = jobFactory;
            _customReportsService = customReportsService;
            _reportAutomationJobScheduler = reportAutomationJobScheduler;
        }

        public void Start()
        {
            _logger.Trace($"[Report Automation] [{_syncJobName}] Creating check report jobs job.");
            // The scheduler has just started the jobs of the enabled reports: the first check waits
            // one interval.
            _nextJobRunTime = DateTime.Now.Add(CheckInterval);
            _checkReportJobsJob = _jobFactory();
            _checkReportJobsJob.SetName(_syncJobName)
                               .ExecuteOnCondition(() => DateTime.Now >= _nextJobRunTime)
                               .SetWork(() => this.JobTask())
                               .OnFaulted(task =>
                               {
                                   _logger.Debug($"[Report Automation] [{_syncJobName}] Check report jobs job faulted unexpectedly.", task.Exception);
                               })
                               .OnAnyResult(task =>
                               {
                                   if (_checkReportJobsJob.Canceled)
                                   {
                                       _logger.Trace($"[Report Automation] [{_syncJobName}] Canceling check report jobs job.");
                                       _checkReportJobsJob = null;
                                   }
                                   else
                                   {
                                       _nextJobRunTime = DateTime.Now.Add(CheckInterval);
                                       _checkReportJobsJob.Enqueue();
                                   }
                               })
                               .Enqueue();
        }

        public void Stop()
        {
            _logger.Trace($"[Report Automation] [{_syncJobName}] Cancel Requested.");
            _checkReportJobsJob.Cancel();
        }

        public void JobTask()
        {
            _runtimeTimer.Restart();
            foreach (var customReport in _customReportsService.GetCustomReports(db => db.ReportsCustoms.Select(x => x)))
            {
                _reportAutomationJobScheduler.CheckJobsForCustomReport(customReport);
            }
            _runtimeTimer.Stop();
            _logger.Trace($"[Report Automation] [{_syncJobName}] Checked report jobs. Elapsed Runtime [{_runtimeTimer.Elapsed}]");
        }
    }
}
