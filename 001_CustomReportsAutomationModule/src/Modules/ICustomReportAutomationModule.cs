/*
 * Produces the exported report file path for a custom report.
 */
using LinqLayer;


namespace CustomReportsAutomation.Module.Modules
{
    public interface ICustomReportAutomationModule
    {
        string GenerateReport(CustomReports customReport);
    }
}
