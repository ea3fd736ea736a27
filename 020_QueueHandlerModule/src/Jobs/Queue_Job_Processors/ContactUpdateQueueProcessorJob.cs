/*
 * Moves queued contact-updated jobs into saved contact update records, as a job that puts itself
 * back in the queue after each run. Start builds a job from the factory and wires it up: a
 * condition that checks _nextJobRunTime, JobTask as the work, and handlers that push the next run
 * ten minutes out after a completed or faulted pass. JobTask sets the shared ProcessorBase pause
 * status and reads each job's JSON parameters. It then resolves the contact and office for the tax
 * entity, saves a populated ContactUpdate and removes the job only when that succeeded. The
 * any-result handler clears the pause status this job set, then either re-enqueues the job or,
 * after a cancel, drops it so that Start has to be called again.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using Common.Logging;
using LinqLayer;
using Newtonsoft.Json;
using Ninject;
using AlneBex.Client.Extensions;
using AlneBex.Client.Transport;
using AlneBex.DAL.Repositories;
using AlneBex.Jobs;
using PortalServiceModel.ViewModels;
using QueueHandler.Module.Classes;
using QueueHandler.Module.Enums;
using QueueHandler.Module.Modules.Queue_Jobs_Module;
using QueueHandler.Module.Services;

namespace QueueHandler.Module.Jobs.Queue_Job_Processors
{
    [SuppressMessage("ReSharper", "SuggestBaseTypeForParameter")]
    [SuppressMessage("ReSharper", "ParameterHidesMember")]
    internal class ContactUpdateQueueProcessorJob
    {
        private readonly ILog _logger;
        private readonly Func<IJob> _jobFactory;
        private readonly IQueueJobsModule _queueJobsModule;
        private readonly Func<IContactUpdateQueueRepository> _contactUpdateQueueRepository;
        private readonly ITransportListener _transportListener;
        /// <summary>
        /// Job built by Start; the any-result handler sets it to null once it sees the job was
        /// canceled.
        /// </summary>
        private IJob _queueProcessorJob;
        private readonly Stopwatch _runtimeTimer;
        /// <summary>
        /// The condition lets work run only after this time; it moves ten minutes ahead after each
        /// completed or faulted pass, and StartNow moves it into the past.
        /// </summary>
        private DateTime _nextJobRunTime;
        /// <summary>
        /// True from the moment JobTask sets the shared pause status, so the any-result handler
        /// clears that status only when this processor set it.
        /// </summary>
        private bool _holdsPause;
        private string _jobName = string.Empty;

        /// <summary>
        /// Set in JobTask, cleared at the end of JobTask and again in the any-result handler, so it
        /// is also false after a faulted pass.
        /// </summary>
        public bool IsJobCurrentlyRunning { get; set; }

        /// <summary>
        /// True after Start enqueues the job, and false again once the any-result handler has seen
        /// a cancel.
        /// </summary>
        public bool HasJobStarted { get; set; }

        // Constructor

        public ContactUpdateQueueProcessorJob(ILoggerFactoryAdapter loggerFactory,
                                          Func<IJob> jobFactory,
                                          [Named(Constansts.IOC_NAMED_QUEUEJOBSMODULE)] IQueueJobsModule queueJobsModule,
                                          Func<IContactUpdateQueueRepository> contactUpdateQueueRepository,
                                          [Named(Constansts.IOC_NAMED_PROCESSORTRANSPORTLISTENER)] ITransportListener transportListener)
        {
            _logger = loggerFactory.GetLogger(GetType());
            _jobFactory = jobFactory;
            _queueJobsModule = queueJobsModule;
            _contactUpdateQueueRepository = contactUpdateQueueRepository;
            _transportListener = transportListener;
            _runtimeTimer = new Stopwatch();
            _nextJobRunTime = LinqLayer.Utility.NullDate;
            IsJobCurrentlyRunning = false;
            HasJobStarted = false;
            _jobName = "ContactUpdateQueueProcessorJob";
        }

        #region Job Control

        /// <summary>
        /// Each call takes a new job from the factory and overwrites _queueProcessorJob, so the job
        /// can only be controlled through the instance built most recently.
        /// </summary>
        public void Start()
        {
            _logger.Trace($"[{_jobName}] Creating contact update processor job");

            _queueProcessorJob = _jobFactory();

            _queueProcessorJob.SetName(_jobName)
                         .ExecuteOnCondition(() =>
                         {
                             // For example, a pass that completes at 09:00 sets the next run to
                             // 09:10, so every check before 09:10 returns false and the work does
                             // not run.
                             bool schedCondition = DateTime.Now > _nextJobRunTime;
                             if (schedCondition)
                                 _logger.Trace($"[{_jobName}] Condition for contact update queue processor job is true. Job will start to run.");
                             return schedCondition;
                         })
                         .SetWork(() => { JobTask(); })
                         .OnFaulted(task =>
                         {
                             // A faulted pass waits the same ten minutes as a completed one, so a
                             // fault does not cause immediate retries.
                             _nextJobRunTime = DateTime.Now.AddMinutes(10);
                             _logger.Debug($"[{_jobName}] Contact update processor job faulted unexpectedly. Next job run time is at {_nextJobRunTime.ToString()} UTC.", task.Exception);
                         })
                         .OnAnyResult(task =>
                         {
                             IsJobCurrentlyRunning = false;
                             // JobTask never releases the pause itself, so this is the only place
                             // it is released, whether the pass completed, faulted or was
                             // canceled.
                             if (_holdsPause)
                             {
                                 _holdsPause = false;
                                 ProcessorBase.SetPauseStatus(false);
                             }
                             // Unless the job was canceled, it goes straight back into the queue,
                             // and the time condition alone decides when its work runs again.
                             if (_queueProcessorJob.Canceled)
                             {
                                 _logger.Trace($"[{_jobName}] Contact update queue processor job canceled.");
                                 HasJobStarted = false;
                                 _queueProcessorJob = null;
                             }
                             else
                             {
                                 _logger.Trace($"[{_jobName}] Enqueuing contact update queue processor job.");
                                 _queueProcessorJob.Enqueue();
                             }
                         })
                         .OnCompleted(task =>
                         {
                             _nextJobRunTime = DateTime.Now.AddMinutes(10);
                             _logger.Trace($"[{_jobName}] Contact update queue processor job completed. Next job run time is at {_nextJobRunTime.ToString()} UTC.");
                         })
                         .OnCanceled(task =>
                         {
                             _logger.Trace($"[{_jobName}] Canceling contact update queue processor job.");
                         })
                         .Enqueue();
            HasJobStarted = true;
        }

        /// <summary>
        /// Uses the job that Start created; the any-result handler then finishes the cancel by
        /// clearing the job and HasJobStarted.
        /// </summary>
        public void Stop()
        {
            _logger.Trace($"[{_jobName}] Cancel Requested.");
            _queueProcessorJob.Cancel();
        }

        public void StartNow()
        {
            // Thirty seconds in the past makes the next condition check true, so the work runs
            // without waiting out the ten minutes.
            _nextJobRunTime = DateTime.Now.AddSeconds(-30);
        }

        #endregion

        #region Job Task

        public void JobTask()
        {
            // If processing is already paused, PauseProcessingWhereRequired is called before this
            // processor sets the pause status for its own pass.
            if (ProcessorBase.IsProcessingPaused == true)
            {
                ProcessorBase.PauseProcessingWhereRequired();
            }

            ProcessorBase.SetPauseStatus(true);
            _holdsPause = true;

            _logger.Trace($"[{_jobName}] Starting contact update queue processor job.");

            IsJobCurrentlyRunning = true;

            _runtimeTimer.Reset();
            _runtimeTimer.Start();

            // Only jobs of the ContactUpdated type are handled here.
            List<QueueJob> jobs = _queueJobsModule.GetQueueJobs(QueueJobType.ContactUpdated);

            foreach (QueueJob job in jobs)
            {
                try
                {
                    var jobParams = JsonConvert.DeserializeObject<Dictionary<string, string>>(job.JSONParams);

                    // A missing parameter throws to the outer catch; the job is logged and never
                    // removed, so it stays in the queue.
                    if (!jobParams.ContainsKey("tax_entity_dto")) throw new MissingFieldException("The job was missing the tax_entity_dto parameter and cannot be completed");

                    var tax_entity_dto = JsonConvert.DeserializeObject<UpdateTaxEntityDTO>(jobParams["tax_entity_dto"]);

                    var failed = false;

                    try
                    {
                        _logger.Trace($"[{_jobName}] Creating new contact update queue.");
                        int contactID = 0;
                        int officeID = 0;
                        (contactID, officeID) = LinqLayer.Utility.GetContactIDAndOfficeIDFromTaxEntityID(tax_entity_dto.ID);
                        if (contactID == 0) throw new Exception($"[{_jobName}] The contact with tax enity id {tax_entity_dto.ID} was not found");

                        // A new repository is taken from the factory for each job and disposed
                        // after its single save.
                        using (var repo = _contactUpdateQueueRepository())
                        {
                            ContactUpdate item = repo.Create();
                            item.ContactID = contactID;
                            item.CompanyName = tax_entity_dto.FileAs;
                            item.PrintAs = tax_entity_dto.PrintAs;
                            item.AddressLine1 = tax_entity_dto.AddressLine1;
                            item.AddressLine2 = tax_entity_dto.AddressLine2;
                            item.AddressLine3 = tax_entity_dto.AddressLine3;
                            item.City = tax_entity_dto.City;
                            item.StateID = tax_entity_dto.State;
                            item.ZipCode = tax_entity_dto.ZipCode;
                            item.Country = tax_entity_dto.Country;
                            item.EmailAddress = tax_entity_dto.Email;
                            item.WebAddress = tax_entity_dto.Website;
                            item.TwitterPageLink = tax_entity_dto.Twitter;
                            item.FacebookPageLink = tax_entity_dto.Facebook;
                            item.LinkedInPageLink = tax_entity_dto.LinkedIn;
                            item.FirstName = tax_entity_dto.FirstName;
                            item.LastName = tax_entity_dto.LastName;
                            item.Title = tax_entity_dto.Title;
                            item.WorkPhone = tax_entity_dto.WorkPhone;
                            item.HomePhone = tax_entity_dto.HomePhone;
                            item.FaxPhone = tax_entity_dto.Fax;
                            item.MobilePhone = tax_entity_dto.MobilePhone;
                            item.ExtraPhone1 = tax_entity_dto.AltPhone;
                            item.IntPhone = tax_entity_dto.InternationalPhone;

                            item.Custom1 = tax_entity_dto.Custom1;
                            item.Custom2 = tax_entity_dto.Custom2;
                            item.Custom3 = tax_entity_dto.Custom3;
                            item.Custom4 = tax_entity_dto.Custom4;
                            item.Custom5 = tax_entity_dto.Custom5;

                            // The office ID comes from the same lookup as the contact ID.
                            item.OfficeID = officeID;

                            repo.Save();
                        }
                    }
                    catch (Exception ex)
                    {
                        // A failure keeps the job in the queue.
                        failed = true;
                        _logger.Error($"[{_jobName}] Contact update creation failed.", ex);
                    }

                    if (failed == false)
                    {
                        // Only jobs whose record was saved are removed; a failed job is picked up
                        // again on the next pass.
                        _queueJobsModule.RemoveJobFromQueue(job.ID);
                    }
                }
                catch (Exception exe)
                {
                    // Catches JSON and missing-parameter errors so that one bad job does not stop
                    // the rest of the loop.
                    _logger.Error($"[{_jobName}] Contact update job failed. Moving to next job.", exe);
                }
            }

            // The timer measures the whole pass over all jobs and is reset at the start of each
            // JobTask.
            _runtimeTimer.Stop();
            IsJobCurrentlyRunning = false;
            _logger.Trace($"[{_jobName}] Contact update queue processor job finished. Elapsed Runtime [{_runtimeTimer.Elapsed}]");
        }
        #endregion
    }
}
