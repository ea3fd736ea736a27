/*
 * Labels for the two report automation requests; each value equals its constant name and the
 * MessageLabel on the matching class.
 */
namespace AlneBex.ServiceModel.Transport.Report_Automation
{
    public class ReportAutomationMessageLabels
    {
        public ReportAutomationMessageLabels()
        {
        }

        public const string ToggleReportAutomationMessage = "ToggleReportAutomationMessage";
        public const string GenerateReportNowMessage = "GenerateReportNowMessage";
    }
}
