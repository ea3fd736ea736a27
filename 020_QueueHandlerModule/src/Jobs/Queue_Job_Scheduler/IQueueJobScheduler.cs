/*
 * Controls the queue processor jobs: start or stop all of them at once, or ask for a run of one of
 * four processors.
 */
namespace QueueHandler.Module.Jobs.Queue_Job_Scheduler
{
    public interface IQueueJobScheduler
    {
        void StartAllJobs();
        void StopAllJobs();
        void RunEsignQueueProcessorJob();
        void RunRemoteQuestionnaireQueueProcessorJob();
        void RunContactUpdateQueueProcessorJob();
        void RunUpdateAPXPayerIDQueueProcessorJob();
    }
}
