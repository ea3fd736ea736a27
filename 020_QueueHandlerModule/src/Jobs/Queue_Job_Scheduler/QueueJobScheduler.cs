/*
 * Owns the four queue processor jobs of this module: it holds the dependencies they need, builds
 * and starts them in StartAllJobs, and cancels them in StopAllJobs. Each processor receives the
 * same logger factory, job factory, queue module and transport listener, plus the repositories or
 * services its kind of request uses. JobRequestQueueHandler calls the Run methods right after it
 * stores a request in the queue file, to ask the matching processor to run at once. Before
 * StartAllJobs, or after StopAllJobs, the processor fields are null and those calls only log.
 */
using System;
using Common.Logging;
using AlneBex.Client.Transport;
using AlneBex.DAL.Repositories;
using AlneBex.DMS;
using AlneBex.Jobs;
using QueueHandler.Module.Jobs.Queue_Job_Processors;
#region Injected using statements
using QueueHandler.Module.Modules.Queue_Jobs_Module;
using QueueHandler.Module.Services;
#endregion

namespace QueueHandler.Module.Jobs.Queue_Job_Scheduler
{
    public class QueueJobScheduler : IQueueJobScheduler
    {
        #region Private Fields

        /// <summary>
        /// Kept alongside _logger so each processor can build its own logger from it.
        /// </summary>
        private readonly ILoggerFactoryAdapter _loggerFactory;
        private readonly ILog _logger;

        /// <summary>
        /// Passed to every processor, each of which invokes it in its own Start to get a separate
        /// IJob.
        /// </summary>
        private readonly Func<IJob> _jobFactory;

        private readonly ITransportListener _transportListener;
        private readonly IDocManager _docManager;

        private readonly IQueueJobsModule _queueJobsModule;
        private readonly IRackSpaceCloudService _rackSpaceCloudService;

        /// <summary>
        /// Factories rather than instances, so processors create repositories when they need them
        /// instead of sharing one.
        /// </summary>
        private readonly Func<IEsignatureRepository> _esignatureRepository;
        private readonly Func<int, IEsignatureSettingsRepository> _esignatureSettingsRepositoryFactory;

        private readonly Func<IContactUpdateQueueRepository> _contactUpdateQueueRepository;

        /// <summary>
        /// Handed only to the APX payer ID processor, which creates one contact repository per
        /// queued request.
        /// </summary>
        private readonly Func<IContactRepository> _contactRepositoryFactory;

        /// <summary>
        /// Null until StartAllJobs runs and again after StopAllJobs; every Run method checks for
        /// null before using its processor.
        /// </summary>
        private EsignQueueProcessorJob _esignQueueProcessorJob;
        private RemoteQuestionnaireQueueProcessorJob _remoteQuestionnaireQueueProcessorJob;
        private ContactUpdateQueueProcessorJob _contactUpdateQueueProcessorJob;
        private UpdateAPXPayerIDQueueProcessorJob _updateAPXPayerIDQueueProcessorJob;

        #endregion

        #region Constructors

        /// <summary>
        /// Only stores dependencies; no processor is created or started until StartAllJobs is
        /// called.
        /// </summary>
        public QueueJobScheduler(
         ILoggerFactoryAdapter loggerFactory,
         Func<IJob> jobFactory,
         ITransportListener transportListener,
         IDocManager docManager,
         IQueueJobsModule queueJobsModule,
         IRackSpaceCloudService rackSpaceCloudService,
         Func<IEsignatureRepository> esignatureRepository,
         Func<int, IEsignatureSettingsRepository> esignatureSettingsRepositoryFactory,
            Func<IContactUpdateQueueRepository> contactUpdateQueueRepository,
            Func<IContactRepository> contactRepositoryFactory)
        {
            _loggerFactory = loggerFactory;
            _logger = loggerFactory.GetLogger(GetType());

            _jobFactory = jobFactory;

            _transportListener = transportListener;
            _docManager = docManager;

            _queueJobsModule = queueJobsModule;
            _rackSpaceCloudService = rackSpaceCloudService;

            _esignatureRepository = esignatureRepository;
            _esignatureSettingsRepositoryFactory = esignatureSettingsRepositoryFactory;

            _contactUpdateQueueRepository = contactUpdateQueueRepository;

            _contactRepositoryFactory = contactRepositoryFactory;
        }

        #endregion

        #region IQueueJobScheduler Members

        /// <summary>
        /// Creates and starts all the jobs.
        /// </summary>
        public void StartAllJobs()
        {
            // The four processors are created and started in a fixed order, each started right
            // after it is built.
            _logger.Trace("[Queue Job Scheduler] Creating jobs.");

            _logger.Trace("[Queue Job Scheduler] Creating esign queue processor job.");
            _esignQueueProcessorJob =
                    new EsignQueueProcessorJob(_loggerFactory, _jobFactory,
                                                _queueJobsModule, _rackSpaceCloudService, _esignatureRepository,
                                                _esignatureSettingsRepositoryFactory, _docManager, _transportListener);
            _esignQueueProcessorJob.Start();

            _logger.Trace("[Queue Job Scheduler] Creating remote questionnaire queue processor job.");
            _remoteQuestionnaireQueueProcessorJob =
                    new RemoteQuestionnaireQueueProcessorJob(_loggerFactory, _jobFactory,
                                                _queueJobsModule, _docManager, _transportListener);
            _remoteQuestionnaireQueueProcessorJob.Start();

            _logger.Trace("[Queue Job Scheduler] Creating contact update queue processor job.");
            _contactUpdateQueueProcessorJob =
                    new ContactUpdateQueueProcessorJob(_loggerFactory, _jobFactory, _queueJobsModule,
                                                                _contactUpdateQueueRepository, _transportListener);
            _contactUpdateQueueProcessorJob.Start();

            _logger.Trace("[Queue Job Scheduler] Creating update APX payerID queue processor job.");
            // This processor receives the contact repository factory, which no other processor
            // here gets.
            _updateAPXPayerIDQueueProcessorJob =
                    new UpdateAPXPayerIDQueueProcessorJob(_loggerFactory, _jobFactory, _queueJobsModule,
                                                                _contactRepositoryFactory, _transportListener);
            _updateAPXPayerIDQueueProcessorJob.Start();
        }

        /// <summary>
        /// Cancels and stops all jobs.
        /// </summary>
        public void StopAllJobs()
        {
            _logger.Trace("[Queue Job Scheduler] Canceling all jobs.");

            // Each field is checked because StopAllJobs may run before StartAllJobs. Clearing the
            // field after Stop makes later Run calls log and skip instead of reaching a stopped
            // processor.
            if (_esignQueueProcessorJob != null)
            {
                _esignQueueProcessorJob.Stop();
                _esignQueueProcessorJob = null;
            }

            if (_remoteQuestionnaireQueueProcessorJob != null)
            {
                _remoteQuestionnaireQueueProcessorJob.Stop();
                _remoteQuestionnaireQueueProcessorJob = null;
            }

            if (_contactUpdateQueueProcessorJob != null)
            {
                _contactUpdateQueueProcessorJob.Stop();
                _contactUpdateQueueProcessorJob = null;
            }

            if (_updateAPXPayerIDQueueProcessorJob != null)
            {
                _updateAPXPayerIDQueueProcessorJob.Stop();
                _updateAPXPayerIDQueueProcessorJob = null;
            }
        }

        /// <summary>
        /// Calling this method starts off the jobprocessor and will queue up any jobs
        /// pertaining to esign.
        /// </summary>
        public void RunEsignQueueProcessorJob()
        {
            // Both checks must pass: a null field means the processors were never started or were
            // stopped, and a processor that is already running is left alone.
            if (_esignQueueProcessorJob != null &&
                !_esignQueueProcessorJob.IsJobCurrentlyRunning)
            {
                _logger.Trace("[Queue Job Scheduler] Running esign queue processor now.");
                _esignQueueProcessorJob.StartNow();
            }
            else
            {
                _logger.Trace("[Queue Job Scheduler] Esign queue processor job is already running or is not created yet.");
            }
        }

        /// <summary>
        /// Same rule as RunEsignQueueProcessorJob; JobRequestQueueHandler calls it after storing a
        /// remote_questionnaire_import request.
        /// </summary>
        public void RunRemoteQuestionnaireQueueProcessorJob()
        {
            if (_remoteQuestionnaireQueueProcessorJob != null &&
                !_remoteQuestionnaireQueueProcessorJob.IsJobCurrentlyRunning)
            {
                _logger.Trace("[Queue Job Scheduler] Running remote questionnaire queue processor now.");
                _remoteQuestionnaireQueueProcessorJob.StartNow();
            }
            else
            {
                _logger.Trace("[Queue Job Scheduler] Remote questionnaire queue processor job is already running or is not created yet.");
            }
        }

        /// <summary>
        /// Same rule again; JobRequestQueueHandler calls it after storing a contact_updated
        /// request.
        /// </summary>
        public void RunContactUpdateQueueProcessorJob()
        {
            if (_contactUpdateQueueProcessorJob != null &&
                !_contactUpdateQueueProcessorJob.IsJobCurrentlyRunning)
            {
                _logger.Trace("[Queue Job Scheduler] Running contact update queue processor now.");
                _contactUpdateQueueProcessorJob.StartNow();
            }
            else
            {
                _logger.Trace("[Queue Job Scheduler] Contact update queue processor job is already running or is not created yet.");
            }
        }

        /// <summary>
        /// JobRequestQueueHandler calls this after storing an update_apx_payer_id request in the
        /// queue file.
        /// </summary>
        public void RunUpdateAPXPayerIDQueueProcessorJob()
        {
            // The APX processor's StartNow only backdates its next run time. A pass under way has
            // already read the queue at its start, so a request added during it waits for a later
            // pass.
            if (_updateAPXPayerIDQueueProcessorJob != null &&
                !_updateAPXPayerIDQueueProcessorJob.IsJobCurrentlyRunning)
            {
                _logger.Trace("[Queue Job Scheduler] Running update APX PayerID queue processor now.");
                _updateAPXPayerIDQueueProcessorJob.StartNow();
            }
            else
            {
                _logger.Trace("[Queue Job Scheduler] Update APX PayerID queue processor job is already running or is not created yet.");
            }
        }

        #endregion
    }
}
