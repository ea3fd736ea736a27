namespace AlroLor.Module.Jobs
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

        /// <summary>
        /// The per-employee sync jobs: starting one replaces the employee's job of that kind, stopping
        /// one that is not running does nothing.
        /// </summary>
        void StartNewContactSyncJob(int employeeID);

        void StopContactSyncJob(int employeeID);

        void StartNewCalendarSyncJob(int employeeID);

        void StopCalendarSyncJob(int employeeID);

        void StartNewMailSyncJob(int employeeID);

        void StopMailSyncJob(int employeeID);

        void StartNewTaskSyncJob(int employeeID);

        void StopTaskSyncJob(int employeeID);

        void StopAllJobs(int employeeID);
    }
}
