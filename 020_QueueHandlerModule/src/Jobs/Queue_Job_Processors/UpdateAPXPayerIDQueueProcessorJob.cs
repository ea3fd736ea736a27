/*
 * Applies queued requests that set a contact's APX payer ID, reading them from the shared queue
 * file and saving each one through the contact repository. Start builds one recurring job from the
 * job factory. The job's condition lets work begin only once the clock passes _nextJobRunTime, and
 * after each completed or faulted run that time moves ten minutes ahead. The job is enqueued again
 * after every result unless it was canceled. StartNow pulls the time into the past, and Stop
 * cancels the job. JobTask takes the shared ProcessorBase pause for its pass and the result
 * handler gives it back, with _holdsPause linking the two.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using Common.Logging;
using LinqLayer;
using Newtonsoft.Json;
using AlneBex.Client.Transport;
using AlneBex.DAL.Optimizations;
using AlneBex.DAL.Repositories;
using AlneBex.DMS;
using AlneBex.Jobs;
using QueueHandler.Module.Classes;
using QueueHandler.Module.Enums;
using QueueHandler.Module.Modules.Queue_Jobs_Module;
using QueueHandler.Module.Services;

namespace QueueHandler.Module.Jobs.Queue_Job_Processors
{
    internal class UpdateAPXPayerIDQueueProcessorJob
    {
        #region Private Fields

        private readonly ILog _logger;

        /// <summary>
        /// Invoked in each Start to get a new IJob, which is then kept in _queueProcessorJob.
        /// </summary>
        private readonly Func<IJob> _jobFactory;

        private readonly IQueueJobsModule _queueJobsModule;
        /// <summary>
        /// Invoked once per queued request, so each request gets its own repository, disposed by
        /// the using block in JobTask.
        /// </summary>
        private readonly Func<IContactRepository> _contactRepositoryFactory;

        private readonly ITransportListener _transportListener;

        /// <summary>
        /// Null until Start runs, and set back to null by the result handler after a canceled run.
        /// </summary>
        private IJob _queueProcessorJob;
        private readonly Stopwatch _runtimeTimer;
        /// <summary>
        /// The local time after which the job condition lets JobTask start; StartNow, the completed
        /// handler and the faulted handler each move it.
        /// </summary>
        private DateTime _nextJobRunTime;
        /// <summary>
        /// True from the moment JobTask sets the shared pause until the result handler clears it,
        /// so this job releases only a pause it took itself.
        /// </summary>
        private bool _holdsPause;
        
        private bool _isJobCurrentlyRunning;
        /// <summary>
        /// QueueJobScheduler reads this to decide whether to call StartNow; JobTask sets it true,
        /// and both JobTask's end and the result handler set it false.
        /// </summary>
        public bool IsJobCurrentlyRunning
        {
            get { return _isJobCurrentlyRunning; }
            set { _isJobCurrentlyRunning = value; }
        }
        
        private bool _hasJobStarted;
        public bool HasJobStarted
        {
            get { return _hasJobStarted; }
            set { _hasJobStarted = value; }
        }

        private string _jobName = string.Empty;

        #endregion

        #region Constructors

        public UpdateAPXPayerIDQueueProcessorJob(ILoggerFactoryAdapter loggerFactory, 
                                Func<IJob> jobFactory, 
                                IQueueJobsModule queueJobsModule, 
                                Func<IContactRepository> contactRepositoryFactory,
                                ITransportListener transportListener)
        {
            _logger = loggerFactory.GetLogger(GetType());

            _jobFactory = jobFactory;
            _queueJobsModule = queueJobsModule;
            _contactRepositoryFactory = contactRepositoryFactory;
            _transportListener = transportListener;

            _runtimeTimer = new Stopwatch();
            _nextJobRunTime = LinqLayer.Utility.NullDate;

            IsJobCurrentlyRunning = false;
            HasJobStarted = false;

            _jobName = "UpdateAPXPayerIDQueueProcessorJob";
        }

        #endregion

        #region Public Methods

        public void Start()
        {
            _logger.Trace(string.Format("[{0}] Creating the Update APX PayerID queue processor job", _jobName));
            // A new job object is built on each Start, so calling Start again after a cancel
            // builds the whole chain anew.
            _queueProcessorJob = _jobFactory.Invoke();
            
            _queueProcessorJob.SetName(_jobName)
                .ExecuteOnCondition(() =>
                {
                    // Example: with _nextJobRunTime at 10:10, a check at 10:05 returns false, and
                    // the condition stays false until the clock passes 10:10.
                    var rtnValue = DateTime.Now > _nextJobRunTime;

                    if (rtnValue)
                        _logger.Trace(string.Format("[{0}] Condition for the Update APX PayerID queue processor job is true. Job will start to run.", _jobName));

                    return rtnValue;
                })
                .SetWork(JobTask)
                .OnFaulted(task =>
                {
                    // A fault waits ten minutes before the next attempt, the same spacing that
                    // follows a completed run.
                    _nextJobRunTime = DateTime.Now.AddMinutes(10);
                    _logger.Debug(string.Format("[{0}] Update APX PayerID queue processor job faulted unexpectedly. Next job run time is at {1} UTC.", _jobName, _nextJobRunTime.ToString()), task.Exception);
                })
                .OnAnyResult(task =>
                {
                    IsJobCurrentlyRunning = false;
                    // The pause is released here rather than in JobTask, so a pass that ends in a
                    // fault still gives it back.
                    if (_holdsPause)
                    {
                        _holdsPause = false;
                        ProcessorBase.SetPauseStatus(false);
                    }

                    // A canceled job is dropped and HasJobStarted is reset, so Start must be
                    // called again. Any other result enqueues the job again, where it waits on the
                    // time condition.
                    if (_queueProcessorJob.Canceled)
                    {
                        _logger.Trace(string.Format("[{0}] Update APX PayerID queue processor job canceled.", _jobName));
                        HasJobStarted = false;
                        _queueProcessorJob = null;
                    }
                    else
                    {
                        _logger.Trace(string.Format("[{0}] Enqueuing the Update APX PayerID processor job.", _jobName));
                        _queueProcessorJob.Enqueue();
                    }
                })
                .OnCompleted(task =>
                {
                    _nextJobRunTime = DateTime.Now.AddMinutes(10);
                    _logger.Trace(string.Format("[{0}] Update APX PayerID queue processor job completed. Next job run time is at {1} UTC.", _jobName, _nextJobRunTime.ToString()));
                })
                .OnCanceled(task =>
                {
                    _logger.Trace(string.Format("[{0}] Canceling Update APX PayerID queue processor job.", _jobName));
                })
                .Enqueue();

            HasJobStarted = true;
        }

        public void Stop()
        {
            _logger.Trace(string.Format("[{0}] Cancel Requested.", _jobName));
            _queueProcessorJob.Cancel();
        }

        public void StartNow()
        {
            // Thirty seconds in the past makes the condition true at its next check; for example,
            // at 10:00:00 the value becomes 09:59:30.
            _nextJobRunTime = DateTime.Now.AddSeconds(-30);
        }

        #endregion

        #region Job Task

        public void JobTask()
        {
            // Before we run our job lets see if we need to wait for another thread 
            // to finish so we don't hit timeout deadlock issues or database write
            // issues from the live filePause thread... 

            if (ProcessorBase.IsProcessingPaused)
            {
                ProcessorBase.PauseProcessingWhereRequired();
            }
            // After any wait, this pass sets the shared pause itself and records that in
            // _holdsPause for the result handler.
            ProcessorBase.SetPauseStatus(true);
            _holdsPause = true;
            
            _logger.Trace(string.Format("[{0}] Starting the Update APX PayerID queue processor job.", _jobName));

            IsJobCurrentlyRunning = true;

            // Reset comes before Start so the elapsed time logged at the end covers only this
            // pass.
            _runtimeTimer.Reset();
            _runtimeTimer.Start();

            // The queue file is read once per pass, so a request added after this point is handled
            // on a following pass.
            var queueJobs = _queueJobsModule.GetQueueJobs(QueueJobType.UpdateAPXPayerID);

            foreach (var queueJob in queueJobs)
            {
                try
                {
                    // JSONParams holds a string-to-string dictionary, and the DTO is a JSON string
                    // stored under one key in it, so the text is parsed twice.
                    var parameters = JsonConvert.DeserializeObject<Dictionary<string, string>>(queueJob.JSONParams);

                    if (!parameters.ContainsKey("update_apx_payer_id_dto"))
                        throw new MissingFieldException(
                            "The job was missing the update_apx_payer_id_dto parameter and cannot be completed");

                    var updateApxPayerIdDto =
                        JsonConvert.DeserializeObject<UpdateAPXPayerIDDTO>(parameters["update_apx_payer_id_dto"]);

                    // Only the inner block's outcome decides removal: a request whose contact
                    // update throws stays in the queue file and is tried again on the next pass.
                    var failedStatus = false;
                    try
                    {
                        _logger.Trace("[" + _jobName + "] Creating new Update APX PayerID queue.");

                        using (var contactRepo = _contactRepositoryFactory.Invoke())
                        {
                            // Takes the first contact with a matching TaxEntityID; if several
                            // match, only that one is updated.
                            var contact = contactRepo.Get(x => x.tblContacts.Where(y => y.TaxEntityID == updateApxPayerIdDto.TaxEntityID), null, null).FirstOrDefault();

                            if (contact == null)
                                throw new Exception(string.Format("[{0}] The contact with tax enity id {1} was not found",
                                    _jobName, updateApxPayerIdDto.TaxEntityID));

                            // The payer ID is stored on the contact in its string form.
                            contact.APXPayerID = updateApxPayerIdDto.PayerID.ToString();


                            contactRepo.Save(contact);
                        }
                        
                    }
                    catch (Exception e)
                    {
                        failedStatus = true;

                        _logger.Error("[" + _jobName + "] Update APX PayerID creation failed.", e);
                    }
                        
                    if (!failedStatus)
                    {
                        _queueJobsModule.RemoveJobFromQueue(queueJob.ID);
                    }
                }
                catch (Exception e)
                {
                    // A request that cannot be parsed or lacks the parameter ends here without
                    // being removed, so it is met again on every pass; the loop still goes on to
                    // the remaining requests.
                    _logger.Error("[" + _jobName + "] The Update APX PayerID job failed. Moving to next job.", e);
                }
            }

            _runtimeTimer.Stop();
            IsJobCurrentlyRunning = false;
            _logger.Trace(string.Format("[{0}] The Update APX PayerID queue processor job finished. Elapsed Runtime [{1}]", _jobName, _runtimeTimer.Elapsed));
        }

        #endregion
    }
}
