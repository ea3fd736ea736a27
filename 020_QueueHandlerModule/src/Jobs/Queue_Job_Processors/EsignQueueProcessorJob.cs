/*
 * Applies queued e-signature status updates to their e-signature records, saves completed signed
 * files into the document manager, and tells clients which records and documents changed. Start
 * builds a job that puts itself back in the queue after each run; a condition checks
 * _nextJobRunTime, and handlers push the next run ten minutes out after a completed or faulted
 * pass and clear the shared ProcessorBase pause status. JobTask reads each ESignDocumentImport job
 * and requires nine parameters. It updates the matching e-signature through HandleJobParameters.
 * When the signature is complete and has no signed document yet, and DMS access and company
 * settings allow it, the file is copied from cloud storage into a temporary file and saved as a
 * new document. The saved e-signature IDs and new document IDs are gathered and sent in one
 * refresh message after the loop. A job is removed only when nothing failed.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Common.Logging;
using LinqLayer;
using Newtonsoft.Json;
using Ninject;
using AlneBex.Client.Extensions;
using AlneBex.Client.Transport;
using AlneBex.DAL.Repositories;
using AlneBex.DMS;
using AlneBex.Jobs;
using AlneBex.ServiceModel.Transport;
using AlneBex.ServiceModel.Transport.Esign.To_Client;
using QueueHandler.Module.Classes;
using QueueHandler.Module.Enums;
using QueueHandler.Module.Modules.Queue_Jobs_Module;
using QueueHandler.Module.Services;

namespace QueueHandler.Module.Jobs.Queue_Job_Processors
{
    [SuppressMessage("ReSharper", "SuggestBaseTypeForParameter")]
    [SuppressMessage("ReSharper", "ParameterHidesMember")]
    public class EsignQueueProcessorJob
    {
        private readonly ILog _logger;
        private readonly Func<IJob> _jobFactory;
        private readonly IQueueJobsModule _queueJobsModule;
        private readonly IRackSpaceCloudService _rackSpaceCloudService;
        private readonly Func<IEsignatureRepository> _esignatureRepositoryFactory;
        private readonly Func<int, IEsignatureSettingsRepository> _esignatureSettingsRepositoryFactory;
        private readonly IDocManager _docManager;
        private readonly ITransportListener _transportListener;
        /// <summary>
        /// Job built by Start; the any-result handler sets it to null after a cancel, and Start
        /// then has to be called again.
        /// </summary>
        private IJob _queueProcessorJob;
        private readonly Stopwatch _runtimeTimer;
        /// <summary>
        /// Earliest time the condition lets work run; moved ten minutes ahead after completion or
        /// fault, and into the past by StartNow.
        /// </summary>
        private DateTime _nextJobRunTime;
        /// <summary>
        /// Records that this processor set the shared pause status, so only then does the
        /// any-result handler clear it.
        /// </summary>
        private bool _holdsPause;
        private string _jobName = string.Empty;

        public bool IsJobCurrentlyRunning { get; set; }

        public bool HasJobStarted { get; set; }

        // Constructor

        public EsignQueueProcessorJob(ILoggerFactoryAdapter loggerFactory, 
                                      Func<IJob> jobFactory,
                                      [Named(Constansts.IOC_NAMED_QUEUEJOBSMODULE)] IQueueJobsModule queueJobsModule,
                                      [Named(Constansts.IOC_NAMED_RACKSPACECLOUDSERVICE)]IRackSpaceCloudService rackSpaceCloudService,
                                      Func<IEsignatureRepository> esignatureRepositoryFactory,
                                      Func<int, IEsignatureSettingsRepository> esignatureSettingsRepositoryFactory,
                                      IDocManager docManager,
                                      [Named(Constansts.IOC_NAMED_PROCESSORTRANSPORTLISTENER)] ITransportListener transportListener)
        {
            _logger = loggerFactory.GetLogger(GetType());
            _jobFactory = jobFactory;
            _queueJobsModule = queueJobsModule;
            _rackSpaceCloudService = rackSpaceCloudService;
            _esignatureRepositoryFactory = esignatureRepositoryFactory;
            _esignatureSettingsRepositoryFactory = esignatureSettingsRepositoryFactory;
            _docManager = docManager;
            _transportListener = transportListener;
            _runtimeTimer = new Stopwatch();
            _nextJobRunTime = LinqLayer.Utility.NullDate;
            IsJobCurrentlyRunning = false;
            HasJobStarted = false;
            _jobName = "EsignQueueProcessorJob";
        }

        #region Job Control

        /// <summary>
        /// Each call builds and enqueues a new job and replaces the stored one.
        /// </summary>
        public void Start()
        {
            _logger.Trace($"[{_jobName}] Creating esign queue processor job");

            _queueProcessorJob = _jobFactory();

            _queueProcessorJob.SetName(_jobName)
                         .ExecuteOnCondition(() =>
                         {
                             // For example, a fault at 14:00 sets the next run to 14:10, and the
                             // condition stays false until then.
                             bool schedCondition = DateTime.Now > _nextJobRunTime;
                             if (schedCondition)
                                 _logger.Trace($"[{_jobName}] Condition for esign queue processor job is true. Job will start to run.");
                             return schedCondition;
                         })
                         .SetWork(() => { JobTask(); })
                         .OnFaulted(task =>
                         {
                             _nextJobRunTime = DateTime.Now.AddMinutes(10);
                             _logger.Debug($"[{_jobName}] Esign queue processor job faulted unexpectedly. Next job run time is at {_nextJobRunTime.ToString()} UTC.", task.Exception);
                         })
                         .OnAnyResult(task =>
                         {
                             IsJobCurrentlyRunning = false;
                             // The pause status that JobTask sets is released only here, after any
                             // outcome.
                             if (_holdsPause)
                             {
                                 _holdsPause = false;
                                 ProcessorBase.SetPauseStatus(false);
                             }
                             // A job that was not canceled is re-enqueued at once and then waits
                             // on the time condition.
                             if (_queueProcessorJob.Canceled)
                             {
                                 _logger.Trace($"[{_jobName}] Esign queue processor job canceled.");
                                 HasJobStarted = false;
                                 _queueProcessorJob = null;
                             }
                             else
                             {
                                 _logger.Trace($"[{_jobName}] Enqueuing esign queue processor job.");
                                 _queueProcessorJob.Enqueue();
                             }
                         })
                         .OnCompleted(task =>
                         {
                             _nextJobRunTime = DateTime.Now.AddMinutes(10);
                             _logger.Trace($"[{_jobName}] Esign queue processor job completed. Next job run time is at {_nextJobRunTime.ToString()} UTC.");
                         })
                         .OnCanceled(task =>
                         {
                             _logger.Trace($"[{_jobName}] Canceling esign queue processor job.");
                         })
                         .Enqueue();
            HasJobStarted = true;
        }

        /// <summary>
        /// Uses the job created by Start; the any-result handler completes the cancel.
        /// </summary>
        public void Stop()
        {
            _logger.Trace($"[{_jobName}] Cancel Requested.");
            _queueProcessorJob.Cancel();
        }

        public void StartNow()
        {
            // Setting the time thirty seconds in the past makes the next condition check pass
            // immediately.
            _nextJobRunTime = DateTime.Now.AddSeconds(-30);
        }

        #endregion

        #region Job Task

        public void JobTask()
        {
            // If processing is already paused, PauseProcessingWhereRequired is called before this
            // pass sets the pause status itself.
            if (ProcessorBase.IsProcessingPaused == true)
            {
                ProcessorBase.PauseProcessingWhereRequired();
            }

            ProcessorBase.SetPauseStatus(true);
            _holdsPause = true;

            _logger.Trace($"[{_jobName}] Starting esign queue processor job.");

            IsJobCurrentlyRunning = true;

            _runtimeTimer.Reset();
            _runtimeTimer.Start();
            // Both lists gather IDs across every job in the pass; an e-signature ID is added even
            // when its job stays queued because the download failed.
            var esignIDsToUdpate = new List<int>();
            var esignDocIDsToUpdate = new List<int>();
            List<QueueJob> jobs = _queueJobsModule.GetQueueJobs(QueueJobType.ESignDocumentImport);           

            foreach (QueueJob job in jobs)
            {
                try
                {
                    var jobParams = JsonConvert.DeserializeObject<Dictionary<string, string>>(job.JSONParams);

                    // All nine keys must be present; the first missing one throws to the outer
                    // catch and leaves the job in the queue.
                    if (!jobParams.ContainsKey("esignature_object")) throw new MissingFieldException("The job was missing the esignature_object parameter and cannot be completed");
                    if (!jobParams.ContainsKey("esignature_status")) throw new MissingFieldException("The job was missing the esignature_status parameter and cannot be completed");
                    if (!jobParams.ContainsKey("notification_time")) throw new MissingFieldException("The job was missing the notification_time parameter and cannot be completed");
                    if (!jobParams.ContainsKey("viewed_by")) throw new MissingFieldException("The job was missing the viewed_by parameter and cannot be completed");
                    if (!jobParams.ContainsKey("consented")) throw new MissingFieldException("The job was missing the consented parameter and cannot be completed");
                    if (!jobParams.ContainsKey("signed_by")) throw new MissingFieldException("The job was missing the signed_by parameter and cannot be completed");
                    if (!jobParams.ContainsKey("declined_by")) throw new MissingFieldException("The job was missing the declined_by parameter and cannot be completed");
                    if (!jobParams.ContainsKey("emailed_to")) throw new MissingFieldException("The job was missing the emailed_to parameter and cannot be completed");
                    if (!jobParams.ContainsKey("signer_count")) throw new MissingFieldException("The job was missing the signer_count parameter and cannot be completed");

                    var esig_obj = JsonConvert.DeserializeObject<ESignatureObject>(jobParams["esignature_object"]);

                    var repo = _esignatureRepositoryFactory();
                    // The record is looked up by reference_id; if none matches, nothing is saved
                    // and the job is not removed, so it stays in the queue.
                    var esig = repo.Get(x => x.ESignatureInfos.Where(y => y.ID == esig_obj.reference_id)).FirstOrDefault();

                    if (esig != null)
                    {
                        var failed = false;

                        esig.HandleJobParameters(
                            jobParams, 
                            esig_obj.id, 
                            esig_obj.estatus_note);

                        // The download happens only once per signature: after success
                        // SignedDocumentID is no longer 0, so later jobs for the same signature
                        // skip this block.
                        if ((esig.IsComplete == true) && (esig.SignedDocumentID == 0))
                        {
                            var DMSStatus = string.Empty;
                            var companyID = LinqLayer.Utility.GetContactCompanyID(esig.ContactID);

                            // When access is denied, DMSStatus receives the reason by reference
                            // and the reason is logged in the else branch.
                            if (DMSCheck.CheckDMSAccess(companyID, _logger, ref DMSStatus) == true)
                            {
                                try
                                {
                                    // Settings are read from a repository built for the contact's
                                    // company.
                                    var settings = _esignatureSettingsRepositoryFactory(companyID).Get(x => x.ESignatureSettings);

                                    // A template-based signature downloads if TemplateDownload is
                                    // on, and any signature downloads if Download is on. For
                                    // example, template ID 5 with both flags off skips the
                                    // download, failed stays false, and the job is removed while
                                    // SignedDocumentID stays 0.
                                    if (((esig.ESignTemplateID > 0) && (settings[0].TemplateDownload == true)) || (settings[0].Download == true))
                                    {
                                        var tempDirectory = Utility.GetTemporaryDirectory().FullName;
                                        var tempFile = new FileInfo(Path.Combine(tempDirectory, esig_obj.file_name));
                                        // A file name containing ".." segments or a rooted path
                                        // could make Path.Combine resolve outside the temporary
                                        // directory, so such names are rejected before anything is
                                        // written.
                                        if (!IsInsideDirectory(tempFile.FullName, tempDirectory))
                                            throw new InvalidDataException($"The esignature file name '{esig_obj.file_name}' does not resolve to a location inside the temporary directory");

                                        // The cloud object at file_path is copied in full into the
                                        // temporary file, which then becomes the document's path.
                                        using (var memStream = _rackSpaceCloudService.GetObjectStream(esig_obj.file_path))
                                        {
                                            using (var fileStream = new FileStream(tempFile.FullName, FileMode.Create))
                                            {
                                                memStream.CopyTo(fileStream);
                                                fileStream.Close();
                                            }
                                            memStream.Close();
                                        }

                                        _logger.Trace($"[{_jobName}] Creating new esign OT doc.");
                                        var document = _docManager.AddNew();
                                        document.DocumentPath = tempFile.FullName;
                                        document.DocumentDate = DateTime.Now;
                                        // A dot is added only when Extension does not already
                                        // start with one; for example "report.pdf" gives "report
                                        // (Signed).pdf".
                                        string dot = tempFile.Extension.Substring(0, 1) != "." ? "." : "";
                                        document.FileName = Path.GetFileNameWithoutExtension(tempFile.Name) + " (Signed)" + dot + tempFile.Extension;
                                        document.FileExtension = tempFile.Extension;
                                        document.FileType = DocumentManager.GetFileTypeDescription(tempFile.Extension);
                                        document.ContactID = esig.ContactID;
                                        document.EmployeeID = 0;

                                        // Year, category and project are copied only when the
                                        // signature has a document and the matching flag is set.
                                        if (esig.HasDocument == true)
                                        {
                                            if (esig.HasDocumentYear == true) document.Year = esig.DocumentYear;
                                            if (esig.HasDocumentCategory == true) document.FileTypeID = esig.DocumentCategoryID;
                                            if (esig.HasDocumentProject == true) document.ProjectID = esig.DocumentProjectID;
                                        }

                                        document.NeedsMoved = true;
                                        _docManager.Save(document);
                                        // The new ID is stored on the signature, which blocks a
                                        // second download, and added to the refresh message.
                                        esig.SignedDocumentID = document.DocumentID;
                                        esignDocIDsToUpdate.Add(document.DocumentID);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // A failure keeps the job queued so the download is tried
                                    // again.
                                    failed = true;
                                    _logger.Error($"[{_jobName}] Esign document creation failed.", ex);
                                }
                            }
                            else
                            {
                                // Without DMS access the job is marked failed, so it stays queued
                                // and the download is tried again on a later pass.
                                failed = true;
                                _logger.Error($"[{_jobName}] DMS cannot be accessed. Esig document will not download: {DMSStatus}");
                            }
                        }
                        esignIDsToUdpate.Add(esig_obj.reference_id);
                        // The e-signature is saved whether or not the download failed, so status
                        // changes from HandleJobParameters are kept either way.
                        repo.Save(esig);                            
                        if (failed == false)
                        {
                            _queueJobsModule.RemoveJobFromQueue(job.ID);
                        }
                    }

                }
                catch (Exception exe)
                {
                    // Catches parameter, JSON and lookup errors so that the loop moves on to the
                    // next job.
                    _logger.Error($"[{_jobName}] Esign job failed. Moving to next job.", exe);
                }
            }

            // The refresh message is enqueued on a background task, so JobTask does not wait for
            // it. It is sent on every pass, even when both lists are empty.
            Task.Run(() =>
            {
                _transportListener.EnqueueMessage(new TransportMessage<RefreshEsignaturesAndNewEsignatureDocsMessage>()
                {
                    To = TransportClientType.MainClient_To_Server_and_Server_Self,
                    RespondBackTo = Guid.Empty,
                    Message = new RefreshEsignaturesAndNewEsignatureDocsMessage()
                    {
                        EsignatureIDs = esignIDsToUdpate,
                        DocumentIDs = esignDocIDsToUpdate
                    }
                });
            });

            _runtimeTimer.Stop();
            IsJobCurrentlyRunning = false;
            _logger.Trace($"[{_jobName}] Esign queue processor job finished. Elapsed Runtime [{_runtimeTimer.Elapsed}]");
        }

        /// <summary>
        /// Appending a separator to the base path stops a sibling such as "C:\Temp\abcd\x" from
        /// matching the base "C:\Temp\abc". The comparison ignores case, and both paths are made
        /// full first so ".." segments are resolved.
        /// </summary>
        private static bool IsInsideDirectory(string path, string directory)
        {
            var basePath = Path.GetFullPath(directory).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar;
            return Path.GetFullPath(path).StartsWith(basePath, StringComparison.OrdinalIgnoreCase);
        }
        #endregion
    }
}
