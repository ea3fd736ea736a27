/*
 * Runs one custom report immediately through the job runner. Start builds an IJob from the
 * factory. The job's condition is always true, its work is JobTask, and its result callbacks log
 * and reset state. JobTask loads the report by ID and asks the automation module for an exported
 * file. It emails that file to all selected staff, or sends an error email to the first one when
 * no file comes back. Nothing here enqueues the job again, so each Start generates the report at
 * most once.
 */
using System;
using Common.Logging;
using AlneBex.Jobs;
using LinqLayer;
using System.Linq;
using ReportsGenerator;
using System.Diagnostics;
using CustomReportsAutomation.Module.Modules;
using CustomReportsAutomation.Module.Services;
using System.Net.Mail;


namespace CustomReportsAutomation.Module.Jobs
{
    public class GenerateReportNowJob
    {
        #region events

        /// <summary>
        /// True while JobTask is executing; set back to false at its end and again in the
        /// any-result callback.
        /// </summary>
        public bool IsJobCurrentlyRunning { get; set; }
        /// <summary>
        /// True from the end of Start until the job finishes, faults or is canceled.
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
        /// Holds the job built in Start; the any-result callback sets it back to null, so Stop only
        /// has a job to cancel between those two points.
        /// </summary>
        private IJob _generateReportNowJob;

        #endregion

        #region used for multi-instance

        /// <summary>
        /// Name given to the IJob and used as a tag in every log line; for report ID 42 it reads
        /// "GenerateReportNowJob-ID:42".
        /// </summary>
        private string _syncJobName = string.Empty;

        #endregion

        #region misc

        /// <summary>
        /// Reset and restarted at the start of each run, so the logged elapsed time covers only
        /// that run.
        /// </summary>
        private readonly Stopwatch _runtimeTimer;

        int _customReportID = 0;

        #endregion

        #endregion

        #region private methods

        #region constructor

        public GenerateReportNowJob(ILoggerFactoryAdapter loggerFactory,
                                    Func<IJob> jobFactory,
                                    ICustomReportsService customReportsService,
                                    ICustomReportAutomationModule customReportAutomationModule,
                                    IEmailService emailService,
                                    int customReportID)
        {
            _logger = loggerFactory.GetLogger(GetType());
            _jobFactory = jobFactory;
            _customReportsService = customReportsService;
            _customReportAutomationModule = customReportAutomationModule;
            _emailService = emailService;
            _runtimeTimer = new Stopwatch();

            this.IsJobCurrentlyRunning = false;
            this.HasJobStarted = false;
            _customReportID = customReportID;
            _syncJobName = $"GenerateReportNowJob-ID:{_customReportID}";
        }

        #endregion constructor

        #endregion

        #region public methods

        #region job management

        public void Start()
        {
            _logger.Trace($"[Report Automation] [{_syncJobName}] Creating generate report now job for custom report with ID {_customReportID}.");
            // A fresh IJob comes from the factory on every Start, replacing any reference already
            // held in the field.
            _generateReportNowJob = _jobFactory();

            _generateReportNowJob.SetName(_syncJobName)
                                   .ExecuteOnCondition(() =>
                                   {
                                       // No waiting condition: the work may run as soon as the job
                                       // runner takes the queued job.
                                       return true;
                                   })
                                   .SetWork(() => this.JobTask())
                                   .OnFaulted(task =>
                                   {
                                       _logger.Debug($"[Report Automation] [{_syncJobName}] Generate report now job faulted unexpectedly.", task.Exception);
                                   })
                                   .OnAnyResult(task =>
                                   {
                                       // Clearing state here rather than in JobTask also covers
                                       // faulted and canceled runs where JobTask never reached its
                                       // end.
                                       IsJobCurrentlyRunning = false;
                                       HasJobStarted = false;
                                       _generateReportNowJob = null;
                                   }) //Job has stopped running (resolved, faulted or cancelled)
                                   .OnCompleted(task =>
                                   {
                                       _logger.Trace($"[Report Automation] [{_syncJobName}] Generate report now job completed.");
                                   })
                                   .OnCanceled(task =>
                                   {
                                       _logger.Trace($"[Report Automation] [{_syncJobName}] Canceling generate report now job.");
                                   })
                                   .Enqueue();
            
            this.HasJobStarted = true;
        }

        public void Stop()
        {
            _logger.Trace($"[Report Automation] [{_syncJobName}] Cancel Requested.");

            // Cancels through the field, which is null before Start and after the job has ended.
            _generateReportNowJob.Cancel();
        }

        public void JobTask()
        {
            _logger.Trace($"[Report Automation] [{_syncJobName}] Starting generate report now job.");
            this.IsJobCurrentlyRunning = true;

            _runtimeTimer.Reset();
            _runtimeTimer.Start();
            
            // Reads the report fresh from the database by ID; FirstOrDefault yields the first
            // match or null.
            var customReport = _customReportsService.GetCustomReports(db => db.ReportsCustoms.Where(x => x.CustomReportID == _customReportID)).FirstOrDefault();
            var exportedFile = _customReportAutomationModule.GenerateReport(customReport);
            if (!exportedFile.IsNullOrEmpty())
            {
                Attachment attachment = new Attachment(exportedFile);

                // Joins all selected staff emails into one recipient string; two selected staff
                // members become one string with a semicolon between them.
                var toAddress = String.Join(";", customReport.SelectedStaffEmails);
                _emailService.SendEmail(toAddress, attachment);
            }
            else
            {
                _logger.Trace($"[Report Automation] [{_syncJobName}] Generate report now job failed to generate the report. Exception should be logged. Sending error email to first selected staff member.");
                // Only the first selected staff email gets the error notice; FirstOrDefault gives
                // null when the list is empty.
                _emailService.SendErrorEmail(customReport.SelectedStaffEmails.FirstOrDefault());
            }

            _runtimeTimer.Stop();
            this.IsJobCurrentlyRunning = false;
            _logger.Trace($"[Report Automation] [{_syncJobName}] Generate report now job finished. Elapsed Runtime [{_runtimeTimer.Elapsed}]");
        }

        #endregion

        #endregion
    }
}
