using System;
using System.Linq;
using Common.Logging;
using LinqLayer;
using Newtonsoft.Json;
using AlneBex.Client.Queue;
using AlneBex.DAL.Optimizations;
using AlneBex.Jobs;
using QueueHandler.Module.Classes;
using QueueHandler.Module.Enums;
#region Injected using statements
using QueueHandler.Module.Jobs.Queue_Job_Scheduler;
using QueueHandler.Module.Modules.Queue_Jobs_Module;
#endregion

namespace QueueHandlers.Module.Handlers
{
    /// <summary>
    /// This handler takes messages from a job queue and adds them to a jobs queue
    /// file on the client computer.  It also has a job running service that will 
    /// pick up jobs from that queue file. 
    /// </summary>
    public class JobRequestQueueHandler : IBrokeredMessageHandler
    {

        #region Fields

        private readonly ILog _logger;
        private readonly IQueueJobsModule _queueJobsModule;
        private readonly IQueueJobScheduler _queueJobScheduler;

        #endregion

        #region Constructors

        /// <summary>
        /// This handler takes messages from a job queue and adds them to a jobs queue
        /// file on the client computer.  It also has a job running service that will 
        /// pick up jobs from that queue file. 
        /// </summary>
        public JobRequestQueueHandler(ILoggerFactoryAdapter loggerFactory,
            IQueueJobsModule queueJobsModule, IQueueJobScheduler queueJobScheduler)
        {
            _logger = loggerFactory.GetLogger(GetType());
            _queueJobsModule = queueJobsModule;
            _queueJobScheduler = queueJobScheduler;
        }

        #endregion

        #region IBrokeredMessageHandler Members

        /// <summary>
        /// Checks each brokered message coming in for matching labels and will 
        /// handle accordingly.
        /// </summary>
        /// <param name="message"></param>
        /// <returns>Returns true if the message was handled and takes care of the 
        /// BrokeredMessage.Complete() method. If returned false the message will become
        /// available for a future pull on the queue.</returns>
        public bool Handle(BrokeredWrapper message)
        {
            // Only messages with this exact label are treated as job requests; any other label
            // falls through and returns false, so the message stays on the queue for another
            // handler.
            if (message.Label == "/job_request/")
            {
                var queueJobMessageRequest =
                    JsonConvert.DeserializeObject<QueueJobMessageRequest>(message.Body);

                // A request with null or empty parameters is never stored, because every processor
                // reads its input from the serialized parameters.
                if (queueJobMessageRequest.parameters != null &&
                    queueJobMessageRequest.parameters.Count > 0)
                {
                    // Every stored job starts as Issued; the job type and parameters are filled in
                    // by the matching case below.
                    var queueJob =
                        new QueueJob
                            {
                                JobStatus = QueueJobStatus.Issued
                            };

                    // The job type is compared in lower case, so "ESIGNATURE_COMPLETE" and
                    // "esignature_complete" are routed the same way. An unknown type leaves the
                    // switch and returns false.
                    switch (queueJobMessageRequest.JobType.ToLower())
                    {

                        // eSignature

                        case "esignature_complete":

                            _logger.Trace("Message is for Esign. Trying to add job to queue file.");

                            queueJob.JobType = QueueJobType.ESignDocumentImport;
                            queueJob.JSONParams =
                                JsonConvert.SerializeObject(queueJobMessageRequest.parameters);

                            // The processor is only woken when the job is confirmed in the queue
                            // file. Returning false lets the broker deliver the message again.
                            var requeueEsignStatus = _queueJobsModule.AddQueueJob(queueJob);

                            if (requeueEsignStatus)
                            {
                                // This only moves the processor's next run time forward; if it is
                                // already running or not yet started, the job waits in the file
                                // for the next scheduled pass.
                                _queueJobScheduler.RunEsignQueueProcessorJob();
                            }

                            return requeueEsignStatus;

                        case "remote_questionnaire_import":

                            queueJob.JobType = QueueJobType.RemoteQuestionnaireImport;
                            queueJob.JSONParams =
                                JsonConvert.SerializeObject(queueJobMessageRequest.parameters);

                            // Same pattern as the esign case: store first, then wake the processor
                            // only on success.
                            var requeueRemoteQuestionnaireImportStatus = _queueJobsModule.AddQueueJob(queueJob);

                            if (requeueRemoteQuestionnaireImportStatus)
                            {
                                _queueJobScheduler.RunRemoteQuestionnaireQueueProcessorJob();
                            }

                            return requeueRemoteQuestionnaireImportStatus;

                        case "contact_updated":

                            queueJob.JobType = QueueJobType.ContactUpdated;
                            queueJob.JSONParams =
                                JsonConvert.SerializeObject(queueJobMessageRequest.parameters);

                            // Same pattern as the esign case: store first, then wake the processor
                            // only on success.
                            var requeueContactUpdateStatus = _queueJobsModule.AddQueueJob(queueJob);

                            if (requeueContactUpdateStatus)
                            {
                                _queueJobScheduler.RunContactUpdateQueueProcessorJob();
                            }

                            return requeueContactUpdateStatus;

                        case "update_apx_payer_id":

                            queueJob.JobType = QueueJobType.UpdateAPXPayerID;
                            queueJob.JSONParams =
                                JsonConvert.SerializeObject(queueJobMessageRequest.parameters);

                            // Same pattern as the esign case: store first, then wake the processor
                            // only on success.
                            var requeueUpdateAPXPayerIDStatus = _queueJobsModule.AddQueueJob(queueJob);

                            if (requeueUpdateAPXPayerIDStatus)
                            {
                                _queueJobScheduler.RunUpdateAPXPayerIDQueueProcessorJob();
                            }

                            return requeueUpdateAPXPayerIDStatus;
                    }
                }
            }

            _logger.Trace("Message is not a job request");
            return false;
        }

        #endregion
    }
}
