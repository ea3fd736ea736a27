/*
 * Routes transport messages by label to the report automation scheduler. Handle claims the toggle
 * and generate-now labels, hands the work to a thread-pool task and returns at once. The task
 * casts the message to its typed form and calls the matching handler method, which starts or stops
 * a scheduled job, or starts a one-off generate job for the report ID carried. Handle returns
 * false for any other label and leaves the message alone.
 */
using Common.Logging;
using CustomReportsAutomation.Module.Jobs;
using AlneBex.Client.Transport;
using AlneBex.ServiceModel.Transport;
using AlneBex.ServiceModel.Transport.Report_Automation.ToService;
using System.Threading.Tasks;

namespace CustomReportsAutomation.Module.Transport
{
    public class ReportAutomationTransportMessageHandler : ITransportMessageHandler
    {
        private readonly ILog _logger;
        private readonly IReportAutomationJobScheduler _reportAutomationJobScheduler;

        /// <summary>
        /// The scheduler is the singleton also used by the start-up module, so both work through
        /// one scheduler instance.
        /// </summary>
        public ReportAutomationTransportMessageHandler(ILoggerFactoryAdapter loggerFactory, IReportAutomationJobScheduler reportAutomationJobScheduler)
        {
            _logger = loggerFactory.GetLogger(GetType());
            _reportAutomationJobScheduler = reportAutomationJobScheduler;
        }

        public bool Handle(TransportMessage message, ITransportQueue transportQueue)
        {
            _logger.Trace("[Report Automation Transport Handler] Message Received. Checking if message is for the report automation module.");

            if (message.MessageLabel == "ToggleReportAutomationMessage")
            {
                _logger.Trace("[Report Automation Transport Handler] Message is to toggle the state of the desired custom report.");
                // True is returned before the task runs, so the transport sees the message as
                // handled even if the job later fails; exceptions thrown inside the task do not
                // reach this method.
                Task.Run(() =>
                {
                    var toggleReportAutomationMessage = message as TransportMessage<ToggleReportAutomationMessage>;
                    HandleToggleReportAutomationcMessage(toggleReportAutomationMessage);
                });
                return true;
            }
            else if (message.MessageLabel == "GenerateReportNowMessage")
            {
                _logger.Trace("[Report Automation Transport Handler] Message is to generate and email the desired custom report now.");
                Task.Run(() =>
                {
                    var generateReportNowMessage = message as TransportMessage<GenerateReportNowMessage>;
                    HandleGeneratReportNowMessage(generateReportNowMessage);
                });
                return true;
            }

            _logger.Trace("[Report Automation Transport Handler] Message not for report automation.");
            // False tells the caller that this handler did not take the message.
            return false;
        }

        public void HandleToggleReportAutomationcMessage(TransportMessage<ToggleReportAutomationMessage> toggleReportAutomationMessage)
        {
            var customReportID = toggleReportAutomationMessage.Message.CustomReportID;
            // The flag picks the action: true schedules a new automation job for the report, and
            // false stops its job.
            if (toggleReportAutomationMessage.Message.CustomReportAutomationEnabled)
            {
                _logger.Trace($"[Report Automation Transport Handler] Creating new report automation job for custom report with ID = {customReportID}.");
                _reportAutomationJobScheduler.StartNewReportAutomationJob(customReportID);
            }
            else
            {
                _logger.Trace($"[Report Automation Transport Handler] Stopping report automation job for custom report with ID = {customReportID}..");
                _reportAutomationJobScheduler.StopReportAutomationJob(customReportID);
            }
        }

        public void HandleGeneratReportNowMessage(TransportMessage<GenerateReportNowMessage> generateReportNowMessage)
        {
            var customReportID = generateReportNowMessage.Message.CustomReportID;
            _logger.Trace($"[Report Automation Transport Handler] Starting generate now report job for custom report with ID = {customReportID}.");
            // Asks the scheduler for an immediate one-off job for the report rather than a
            // scheduled one.
            _reportAutomationJobScheduler.StartGenerateReportNowJob(customReportID);
        }
    }
}
