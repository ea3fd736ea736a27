/*
 * Runs one custom report on a repeating schedule through the job runner. Start builds an IJob
 * whose condition waits until local time reaches _nextJobRunTime and whose work is JobTask. After
 * every result the same IJob is enqueued again unless it was canceled, so it keeps cycling.
 * JobTask takes a process-wide pause under a lock shared by all instances. It then generates and
 * emails the report, saves a new next delivery date, and moves _nextJobRunTime to the report's
 * stored next run time. A missing or disabled report makes JobTask cancel its own job, which the
 * any-result callback then drops instead of enqueuing.
 */
using System;
using Common.Logging;
using AlneBex.Jobs;
using AlneBex.Client.Helpers;
using LinqLayer;
using System.Linq;
using ReportsGenerator;
using System.Diagnostics;
using CustomReportsAutomation.Module.Modules;
using CustomReportsAutomation.Module.Services;
using System.Net.Mail;


namespace CustomReportsAutomation.Module.Jobs
{
    public class ReportAutomationJob
    {
        #region events

        /// <summary>
        /// True while JobTask is executing; cleared at its end and again in the any-result
        /// callback.
        /// </summary>
        public bool IsJobCurrentlyRunning { get; set; }
        /// <summary>
        /// Cleared only when a canceled run ends; a completed or faulted run keeps it true because
        /// the job is enqueued again.
        /// </summary>
        public bool HasJobStarted { get; set; }

        #endregion

        #region private support variables

        #region services

        private readonly ILog _logger;
        private readonly Func<IJob> _jobFactory;
        private readonly ICustomReportsService _customReportsService;
        private readonly ICustomReportAutomationModule _customReportAutomationModule;
        private readonly IEmailService _emailService;
        #endregion

        #region Jobs

        /// <summary>
        /// Kept for the whole life of the schedule, since the any-result callback enqueues this
        /// same IJob again; set to null only after a canceled run.
        /// </summary>
        private IJob _reportAutomationJob;

        #endregion

        #region used for multi-instance

        private string _syncJobName = string.Empty;

        #endregion

        #region misc

        private readonly Stopwatch _runtimeTimer;

        /// <summary>
        /// Gate for the execute condition; starts as the constructor's value and is replaced after
        /// each run that found an enabled report.
        /// </summary>
        private DateTime _nextJobRunTime;

        int _customReportID = 0;

        /// <summary>
        /// True only between JobTask setting the shared pause status and the any-result callback
        /// clearing it, so the callback releases only a pause this instance set.
        /// </summary>
        private bool _holdsPause;

        /// <summary>
        /// Static, so every ReportAutomationJob instance shares one lock and only one of them
        /// checks and sets the pause status at a time.
        /// </summary>
        private static readonly object _pauseLock = new object();

        #endregion

        #endregion

        #region private methods

        #region constructor

        public ReportAutomationJob(ILoggerFactoryAdapter loggerFactory,
                                    Func<IJob> jobFactory,
                                    ICustomReportsService customReportsService,
                                    ICustomReportAutomationModule customReportAutomationModule,
                                    IEmailService emailService,
                                    int customReportID,
                                    DateTime nextRunTime)
        {
            _logger = loggerFactory.GetLogger(GetType());
            _jobFactory = jobFactory;
            _customReportsService = customReportsService;
            _customReportAutomationModule = customReportAutomationModule;
            _emailService = emailService;
            _runtimeTimer = new Stopwatch();

            _nextJobRunTime = nextRunTime;

            this.IsJobCurrentlyRunning = false;
            this.HasJobStarted = false;
            _customReportID = customReportID;
            _syncJobName = $"ReportAutomationJob-ID:{_customReportID}";
        }

        #endregion constructor

        #endregion

        #region public methods

        #region job management

        public void Start()
        {
            _logger.Trace($"[Report Automation] [{_syncJobName}] Creating report automation job for custom report with ID {_customReportID}.");
            _reportAutomationJob = _jobFactory();

            _reportAutomationJob.SetName(_syncJobName)
                                   .ExecuteOnCondition(() =>
                                   {
                                       // With _nextJobRunTime at 09:00 local time, this returns
                                       // false at 08:59 and true at 09:00 or at any later check.
                                       var shouldJobBeRunning = DateTime.Now >= _nextJobRunTime;
                                       if (shouldJobBeRunning)
                                       {
                                           _logger.Trace($"[Report Automation] [{_syncJobName}] Condition for report automation job is true. Job will start to run.");
                                       }
                                       return shouldJobBeRunning;
                                   })
                                   .SetWork(() => this.JobTask())
                                   .OnFaulted(task =>
                                   {
                                       _logger.Debug($"[Report Automation] [{_syncJobName}] Report automation job faulted unexpectedly. Next job run time is at {_nextJobRunTime.ToString()} local time.", task.Exception);
                                   })
                                   .OnAnyResult(task =>
                                   {
                                       IsJobCurrentlyRunning = false;
                                       // Also runs for faulted and canceled results, so the pause
                                       // is released even when JobTask threw before its end.
                                       if (_holdsPause)
                                       {
                                           _holdsPause = false;
                                           ProcessorBase.SetPauseStatus(false);
                                       }
                                       // Canceled decides the loop: a canceled job is dropped and
                                       // HasJobStarted cleared; otherwise the same IJob goes back
                                       // on the queue and waits on the condition again.
                                       if (_reportAutomationJob.Canceled)
                                       {
                                           _logger.Trace($"[Report Automation] [{_syncJobName}] Canceling report automation job.");
                                           HasJobStarted = false;
                                           _reportAutomationJob = null;
                                       }
                                       else
                                       {
                                           _logger.Trace($"[Report Automation] [{_syncJobName}] Enqueuing report automation job.");
                                           _reportAutomationJob.Enqueue();
                                       }
                                   }) //Job has stopped running (resolved, faulted or cancelled)
                                   .OnCompleted(task =>
                                   {
                                       _logger.Trace($"[Report Automation] [{_syncJobName}] Report automation job completed. Next job run time is at {_nextJobRunTime.ToString()} local time.");
                                   })
                                   .OnCanceled(task =>
                                   {
                                       _logger.Trace($"[Report Automation] [{_syncJobName}] Canceling report automation job.");
                                   })
                                   .Enqueue();
            
            this.HasJobStarted = true;
        }

        public void Stop()
        {
            _logger.Trace($"[Report Automation] [{_syncJobName}] Cancel Requested.");

            // Null-conditional because the field becomes null once a canceled run ends.
            _reportAutomationJob?.Cancel();
        }

        public void JobTask()
        {
            lock (_pauseLock)
            {
                // If processing is already paused, PauseProcessingWhereRequired is called before
                // this job sets the pause status itself.
                if (ProcessorBase.IsProcessingPaused)
                {
                    ProcessorBase.PauseProcessingWhereRequired();
                }
                ProcessorBase.SetPauseStatus(true); //So other jobs can't update the database whilst we're running this job.
                // Set right after the pause so the any-result callback knows to clear it.
                _holdsPause = true;
            }

            _logger.Trace($"[Report Automation] [{_syncJobName}] Starting report automation job.");
            this.IsJobCurrentlyRunning = true;

            _runtimeTimer.Reset();
            _runtimeTimer.Start();

            _logger.Trace($"[Report Automation] [{_syncJobName}] Getting custom report job with ID = {_customReportID}.");
            var customReport = _customReportsService.GetCustomReports(db => db.ReportsCustoms.Where(x => x.CustomReportID == _customReportID)).FirstOrDefault();
            // Uses the freshly loaded report, so turning off automation in the database stops the
            // job at its next due run.
            if (customReport != null && customReport.AutomationEnabled)
            {
                _logger.Trace($"[Report Automation] [{_syncJobName}] Generating report.");
                var exportedFile = _customReportAutomationModule.GenerateReport(customReport);
                if (!exportedFile.IsNullOrEmpty())
                {
                    _logger.Trace($"[Report Automation] [{_syncJobName}] Emailing report.");
                    Attachment attachment = new Attachment(exportedFile);

                    // All selected staff emails are joined into one recipient string separated by
                    // semicolons.
                    var toAddress = String.Join(";", customReport.SelectedStaffEmails);
                    _emailService.SendEmail(toAddress, attachment);
                }
                else
                {
                    _logger.Trace($"[Report Automation] [{_syncJobName}] Report automation job failed to generate the report. Exception should be logged.");
                    // Only the first selected staff email gets the error notice; FirstOrDefault
                    // gives null for an empty list.
                    _emailService.SendErrorEmail(customReport.SelectedStaffEmails.FirstOrDefault());
                }

                _logger.Trace($"[Report Automation] [{_syncJobName}] Calculating next run date.");
                // The next delivery date is computed and saved on both the success path and the
                // error path.
                customReport.NextDeliveryDate = ReportGenerator.GenerateNextOccurrenceInSeries(customReport, false);

                _logger.Trace($"[Report Automation] [{_syncJobName}] Saving report.");
                _customReportsService.updateCustomReport(customReport, _customReportID);

                // Read back after the save; the re-enqueued job's condition compares against this
                // new time.
                _nextJobRunTime = customReport.NextAutomationRunTime;
            }
            else
            {
                _logger.Trace($"[Report Automation] [{_syncJobName}] Stopping job because it is no longer enabled.");
                // Cancels this instance's own IJob from inside its work; the any-result callback
                // then sees Canceled and drops the job instead of enqueuing it again.
                Stop();
            }

            _runtimeTimer.Stop();
            IsJobCurrentlyRunning = false;
            _logger.Trace($"[Report Automation] [{_syncJobName}] Report automation job finished. Elapsed Runtime [{_runtimeTimer.Elapsed}]");
        }

        #endregion

        #endregion
    }
}
