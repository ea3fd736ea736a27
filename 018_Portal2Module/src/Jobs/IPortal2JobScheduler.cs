/*
 * Declares starting and stopping all jobs, plus running three download jobs individually.
 */
namespace Portal2.Module.Jobs {
    public interface IPortal2JobScheduler {
        void StartAllJobs();
        void RunUnsyncedPaymentDownloadJob();
        void RunOldRecurringPaymentDownloadJob();
        void RunOldPayNowDownloadJob();
        void StopAllJobs();
    }
}
