/*
 * Starts and stops every report automation job by forwarding to the scheduler it is given; it
 * holds no state, so any instance works with any scheduler.
 */
using CustomReportsAutomation.Module.Jobs;
using AlneBex.Client.Transport;


namespace CustomReportsAutomation.Module
{
    public class ReportAutomationProgram
    {
        public void Start(IReportAutomationJobScheduler reportAutomationJobScheduler)
        {
            reportAutomationJobScheduler.StartAllJobs();
        }

        public void Stop(IReportAutomationJobScheduler reportAutomationJobScheduler)
        {
            reportAutomationJobScheduler.StopAllJobs();
        }
    }
}
