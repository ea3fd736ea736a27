using System;
using System.IO;
using Common.Logging;
using LinqLayer;

namespace CustomReportsAutomation.Module.Modules
{
    /// <summary>
    /// Runs a saved custom report: picks the report's Generate* method by the Reports row it was
    /// saved from and returns the exported file's path ("" when the report failed or is of a kind
    /// the module does not run).
    /// </summary>
    public partial class CustomReportAutomationModule
    {
        // The Reports rows (DatabaseUpdate PopulateReportsTable) the module can run.
        private const int ARRealizationSummaryReportID = 3;
        private const int ARRealizationPartialReportID = 4;
        private const int WIPSummaryReportID = 17;
        private const int WIPFullReportID = 19;
        private const int WIPAgedReportID = 81;

        private readonly ILog _logger;

        public CustomReportAutomationModule(ILoggerFactoryAdapter loggerFactory)
        {
            _logger = loggerFactory.GetLogger(GetType());
        }

        public string GenerateReport(CustomReports customReport)
        {
            switch (customReport.ReportID)
            {
                case ARRealizationSummaryReportID:
                    return GenerateARRealizationSummary(customReport);
                case ARRealizationPartialReportID:
                    return GenerateARRealizationPartial(customReport);
                case WIPSummaryReportID:
                    return GenerateWIPSummaryReport(customReport);
                case WIPFullReportID:
                    return GenerateWIPFullReport(customReport);
                case WIPAgedReportID:
                    return GenerateWIPAgedSummaryReport(customReport);
                default:
                    _logger.Debug($"[Report Automation Module] Custom report {customReport.CustomReportID} is of report {customReport.ReportID}, which cannot be automated.");
                    return string.Empty;
            }
        }

        /// <summary>
        /// A new PDF file's path under %TEMP%/PelriNor/CustomReports, named after the report and the
        /// time, e.g. WIPReport_Summary_20240301_073000_123.pdf.
        /// </summary>
        private string GetFileName(string reportName)
        {
            return Path.Combine(Path.GetTempPath(), "PelriNor", "CustomReports", $"{reportName}_{DateTime.Now:yyyyMMdd_HHmmss_fff}.pdf");
        }
    }
}
