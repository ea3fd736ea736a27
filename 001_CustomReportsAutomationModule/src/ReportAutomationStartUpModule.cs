/*
 * Hooks report automation into the host's module life cycle. On initialize it builds a
 * ReportAutomationProgram and starts all jobs through the injected scheduler; on uninitialize it
 * stops them and drops its references. Initialize must run before Uninitialize, because the
 * program instance is created only there.
 */
using Common.Logging;
using CustomReportsAutomation.Module.Jobs;
using AlneBex.Client.Initialization;
using AlneBex.Client.Transport;

namespace CustomReportsAutomation.Module
{
    public class ReportAutomationStartUpModule : OTXModuleInitializer
    {
        private ILog _logger;
        private IReportAutomationJobScheduler _reportAutomationJobScheduler;
        private ReportAutomationProgram _reportAutomationProgram;

        /// <summary>
        /// The scheduler is bound as a singleton, so this is the same instance the transport
        /// message handler uses to start and stop single jobs.
        /// </summary>
        public ReportAutomationStartUpModule(ILoggerFactoryAdapter loggerFactory, IReportAutomationJobScheduler reportAutomationJobScheduler)
        {
            _logger = loggerFactory.GetLogger(GetType());
            _reportAutomationJobScheduler = reportAutomationJobScheduler;
        }

        public override void Initialize()
        {
            _logger.Debug("[Report Automation] " + ("***************************************" + "Starting Report Automation." + "***************************************"));
            _reportAutomationProgram = new ReportAutomationProgram();
            _reportAutomationProgram.Start(_reportAutomationJobScheduler);
            _logger.Trace("[Report Automation] Report Automation has started.");
        }

        public override void Uninitialize()
        {
            _logger.Trace("[Report Automation] Stopping Report Automation.");
            // After these lines every field is null, so calling Initialize again on this instance
            // would fail on the null logger.
            _reportAutomationProgram.Stop(_reportAutomationJobScheduler);
            _reportAutomationProgram = null;
            _reportAutomationJobScheduler = null;
            _logger.Debug("[Report Automation] Report Automation has stopped.");
            _logger = null;
        }
    }
}
