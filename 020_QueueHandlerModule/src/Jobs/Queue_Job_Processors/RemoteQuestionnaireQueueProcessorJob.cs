/*
 * Imports remote questionnaire files that were queued as RemoteQuestionnaireImport jobs. Start
 * builds a recurring job from the injected factory. That job runs JobTask once the current time
 * passes _nextJobRunTime, sets the next run ten minutes after a completion or a fault, and
 * re-enqueues itself after each result unless it was canceled. JobTask waits for and then takes
 * the shared pause flag in ProcessorBase, and for each queued job downloads the file into the
 * temporary directory and saves a document for it. A job leaves the queue only on success. The ids
 * of the new documents then go to the client in one transport message.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Threading.Tasks;
using Common.Logging;
using QueueHandler.Module.Classes;
using QueueHandler.Module.Enums;
using QueueHandler.Module.Modules.Queue_Jobs_Module;
using LinqLayer;
using Newtonsoft.Json;
using AlneBex.Client.Transport;
using AlneBex.DMS;
using AlneBex.Jobs;
using AlneBex.ServiceModel.Transport;
using AlneBex.ServiceModel.Transport.Remote_Questionnaire.To_Client;

namespace QueueHandler.Module.Jobs.Queue_Job_Processors
{
    public class RemoteQuestionnaireQueueProcessorJob
    {
        private readonly ILog _logger;
        private readonly Func<IJob> _jobFactory;
        private readonly IQueueJobsModule _queueJobsModule;
        private readonly IDocManager _docManager;
        private readonly ITransportListener _transportListener;
        private IJob _queueProcessorJob;
        private readonly Stopwatch _runtimeTimer;
        private DateTime _nextJobRunTime;
        /// <summary>
        /// True while this instance has set the shared pause flag; OnAnyResult clears the flag only
        /// when this is true.
        /// </summary>
        private bool _holdsPause;

        private bool _isJobCurrentlyRunning;
        public bool IsJobCurrentlyRunning
        {
            get => _isJobCurrentlyRunning;
            set => _isJobCurrentlyRunning = value;
        }

        private bool _hasJobStarted;
        public bool HasJobStarted
        {
            get => _hasJobStarted;
            set => _hasJobStarted = value;
        }

        private string _jobName = string.Empty;

        public RemoteQuestionnaireQueueProcessorJob(ILoggerFactoryAdapter loggerFactory, Func<IJob> jobFactory,
            IQueueJobsModule queueJobsModule, IDocManager docManager, ITransportListener transportListener)
        {
            _logger = loggerFactory.GetLogger(GetType());
            _jobFactory = jobFactory;
            _queueJobsModule = queueJobsModule;
            _docManager = docManager;
            _transportListener = transportListener;
            _runtimeTimer = new Stopwatch();
            _nextJobRunTime = LinqLayer.Utility.NullDate;
            IsJobCurrentlyRunning = false;
            HasJobStarted = false;
            this._jobName = "RemoteQuestionnaireQueueProcessorJob";
        }

        public void Start()
        {
            _logger.Trace($"[{_jobName}] Creating remote questionnaire queue processor job");
            _queueProcessorJob = _jobFactory();

            _queueProcessorJob
                .SetName(_jobName)
                .ExecuteOnCondition(() =>
                {
                    // Checked before the work runs: a run that completes at 09:00 sets the next
                    // time to 09:10, so this stays false until after 09:10.
                    var retVal = DateTime.Now > _nextJobRunTime;

                    if (retVal)
                        _logger.Trace($"[{_jobName}] Condition for remote questionnaire queue processor job is true. Job will start to run.");

                    return retVal;
                })
                .SetWork(() =>
                {
                    JobTask();
                })
                .OnFaulted(task =>
                {
                    // A fault also moves the next run ten minutes out, so a failing run is not
                    // retried at once.
                    _nextJobRunTime = DateTime.Now.AddMinutes(10);
                    _logger.Debug($"[{_jobName}] Remote questionnaire queue processor job faulted unexpectedly. Next job run time is at {_nextJobRunTime} UTC.", task.Exception);
                })
                .OnAnyResult(task =>
                {
                    IsJobCurrentlyRunning = false;
                    // JobTask sets the shared pause flag but never clears it; this handler
                    // releases it after success, fault or cancel, so other processors are not left
                    // waiting.
                    if (_holdsPause)
                    {
                        _holdsPause = false;
                        ProcessorBase.SetPauseStatus(false);
                    }

                    // A canceled job is dropped, and HasJobStarted is reset so that Start can
                    // build a new one; any other result enqueues the same job to wait for its next
                    // run time.
                    if (_queueProcessorJob.Canceled)
                    {
                        _logger.Trace($"[{_jobName}] Remote questionnaire queue processor job canceled.");
                        HasJobStarted = false;
                        _queueProcessorJob = null;
                    }
                    else
                    {
                        _logger.Trace($"[{_jobName}] Enqueuing remote questionnaire queue processor job.");
                        _queueProcessorJob.Enqueue();
                    }
                })
                .OnCompleted(task =>
                {
                    _nextJobRunTime = DateTime.Now.AddMinutes(10);
                    _logger.Trace($"[{_jobName}] Remote questionnaire queue processor job completed. Next job run time is at {_nextJobRunTime} UTC.");
                })
                .OnCanceled(task =>
                {
                    _logger.Trace($"[{_jobName}] Canceling remote questionnaire queue processor job.");
                })
                .Enqueue();

            HasJobStarted = true;
        }

        public void Stop()
        {
            _logger.Trace($"[{_jobName}] Cancel Requested.");
            // Start must have run first, and the field becomes null once a canceled run finishes.
            _queueProcessorJob.Cancel();
        }

        public void StartNow()
        {
            // Putting the run time 30 seconds in the past makes the next condition check true, so
            // the job runs at that check instead of waiting out the ten-minute gap.
            _nextJobRunTime = DateTime.Now.AddSeconds(-30);
        }

        public void JobTask()
        {
            // If another processor holds the flag, this blocks until the flag is cleared, then
            // takes the flag for this run.
            if (ProcessorBase.IsProcessingPaused)
            {
                ProcessorBase.PauseProcessingWhereRequired();
            }
            // While this is set, any code calling PauseProcessingWhereRequired waits until
            // OnAnyResult clears it.
            ProcessorBase.SetPauseStatus(true);
            _holdsPause = true;

            _logger.Trace($"[{_jobName}] Starting remote questionnaire queue processor job.");

            IsJobCurrentlyRunning = true;
            _runtimeTimer.Reset();
            _runtimeTimer.Start();

            // Gathers the ids of documents created in this run; they are sent once after the loop,
            // even when the list is empty.
            var docIDsToUdpate = new List<int>();
            var queueJobs = _queueJobsModule.GetQueueJobs(QueueJobType.RemoteQuestionnaireImport);
            foreach (var queueJob in queueJobs)
            {
                try
                {
                    // Each job has its own try, so a bad job is logged and skipped without being
                    // removed from the queue, and the remaining jobs still run.
                    var queueJobParams = JsonConvert.DeserializeObject<Dictionary<string, string>>(queueJob.JSONParams);
                    // All three keys are required; if one is missing, the exception is caught
                    // below and the job stays queued for a later run.
                    if (!queueJobParams.ContainsKey("file_name"))
                    {
                        throw new MissingFieldException(
                            "The job was missing the file_name parameter and cannot be completed");
                    }
                    if (!queueJobParams.ContainsKey("file_url"))
                    {
                        throw new MissingFieldException(
                            "The job was missing the file_url parameter and cannot be completed");
                    }
                    if (!queueJobParams.ContainsKey("local_contact_ID"))
                    {
                        throw new MissingFieldException(
                            "The job was missing the local_contact_ID parameter and cannot be completed");
                    }

                    var fileName = queueJobParams["file_name"];
                    var fileUrl = queueJobParams["file_url"];
                    // int.Parse throws on a non-numeric id, and the outer catch logs that error.
                    var localContactID = int.Parse(queueJobParams["local_contact_ID"]);

                    var failedDocCreation = false;
                    try
                    {
                        // Both paths are made full before comparing. With temporary directory
                        // C:\Temp\abc, the file_name ..\x.pdf resolves to C:\Temp\x.pdf, which
                        // fails the check and throws before anything is downloaded.
                        var temporaryDirectory = Path.GetFullPath(Utility.GetTemporaryDirectory().FullName);
                        var destinationFile = new FileInfo(Path.Combine(temporaryDirectory, fileName));
                        if (!IsInsideDirectory(destinationFile.FullName, temporaryDirectory))
                        {
                            throw new ArgumentException(
                                "The file_name parameter does not resolve to a file inside the temporary directory");
                        }
                        // FileMode.Create overwrites any existing file of the same name at that
                        // path.
                        using (var stream = Portal2.Manager.Instance.DownloadDocument(fileUrl))
                        {
                            using (FileStream fileStream = new FileStream(destinationFile.FullName, FileMode.Create))
                            {
                                stream.CopyTo(fileStream);
                                fileStream.Close();
                            }
                            stream.Close();
                        }

                        _logger.Trace($"[{_jobName}] Creating new remote questionnaire OT doc.");
                        // The document points at the downloaded file, takes its type description
                        // from the extension and links to the contact id from the job parameters.
                        var newDocument = _docManager.AddNew();
                        newDocument.DocumentPath = destinationFile.FullName;
                        newDocument.DocumentDate = DateTime.Now;
                        newDocument.FileName = destinationFile.Name;
                        newDocument.FileExtension = destinationFile.Extension;
                        newDocument.FileType = DocumentManager.GetFileTypeDescription(destinationFile.Extension);
                        newDocument.ContactID = localContactID;
                        newDocument.EmployeeID = 0;
                        newDocument.NeedsMoved = true;
                        _docManager.Save(newDocument);
                        docIDsToUdpate.Add(newDocument.DocumentID);
                    }
                    catch (Exception e)
                    {
                        // A failed download or save is logged here, and the job stays queued so a
                        // later run can try it again.
                        failedDocCreation = true;
                        _logger.Error($"[{_jobName}] Remote questionnaire document creation failed.", e);
                    }

                    if (!failedDocCreation)
                    {
                        _queueJobsModule.RemoveJobFromQueue(queueJob.ID);
                    }
                }
                catch (Exception e)
                {
                    _logger.Error($"[{_jobName}] Remote questionnaire job failed. Moving to next job.", e);
                }
            }
            // The message is sent on a task that is never awaited, so the run ends and stops its
            // timer without waiting for delivery.
            Task.Run(() => _transportListener.EnqueueMessage(
                new TransportMessage<RefreshOTDocumentsForRemoteQuestionnaireMessage>()
                {
                    To = TransportClientType.AlneBex,
                    RespondBackTo = Guid.Empty,
                    Message = new RefreshOTDocumentsForRemoteQuestionnaireMessage()
                    {
                        DocumentIDs = docIDsToUdpate
                    }
                }));

            _runtimeTimer.Stop();
            // OnAnyResult also clears this flag, which covers runs that end in an exception.
            IsJobCurrentlyRunning = false;

            _logger.Trace($"[{_jobName}] Remote questionnaire queue processor job finished. Elapsed Runtime [{_runtimeTimer.Elapsed}]");
        }

        /// <summary>
        /// A separator is added before the prefix test, so C:\Temp2\a.txt does not count as inside
        /// C:\Temp. Letter case is ignored in the comparison.
        /// </summary>
        private static bool IsInsideDirectory(string fullPath, string directory)
        {
            var basePath = directory.EndsWith(Path.DirectorySeparatorChar.ToString())
                ? directory
                : directory + Path.DirectorySeparatorChar;
            return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase);
        }
    }
}
