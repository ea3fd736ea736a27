namespace AlroLor.Module.Jobs.Job_Interfaces
{
    public interface IExchangeJobScheduler
    {
        void StartAllJobs();

        void StopAllJobs();

        void StopCheckEmployeesExchangeAuthenticationJob();

        /// <summary>
        /// Running and started are separate queries, so a job can have started without still
        /// running.
        /// </summary>
        bool IsCheckEmployeesExchangeAuthenticationJobRunning();       
        
        bool HasCheckEmployeesExchangeAuthenticationJobStarted();
    }
}
