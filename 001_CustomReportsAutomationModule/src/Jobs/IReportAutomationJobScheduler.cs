/*
 * Contract for starting, stopping and reconciling scheduled report automation jobs and one-off
 * generate-now jobs, keyed by custom report ID.
 */
using LinqLayer;


namespace CustomReportsAutomation.Module.Jobs
{
    public interface IReportAutomationJobScheduler
    {
        void StartAllJobs();
        void StartNewReportAutomationJob(int customReportID);
        void StartGenerateReportNowJob(int customReportID);
        void StopAllJobs();
        void StopReportAutomationJob(int customReportID);
        void CheckJobsForCustomReport(CustomReports customReport);
    }
}
