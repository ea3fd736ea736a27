/*
 * Start initializes Portal 2 and logs its settings before telling the scheduler to start all jobs;
 * Stop only asks the scheduler to stop them.
 */
using Common.Logging;
using Portal2.Module.Jobs;

namespace Portal2.Module
{
    public class Portal2Program
    {
        public void Start(IPortal2JobScheduler portal2JobScheduler, ILog logger)
        {
            Portal2Utility.InitializePortal2(logger);

            portal2JobScheduler.StartAllJobs();
        }

        public void Stop(IPortal2JobScheduler portal2JobScheduler)
        {
            portal2JobScheduler.StopAllJobs();
        }
    }
}
