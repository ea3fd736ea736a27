/*
 * Routes incoming transport messages by label to the Portal 2 job scheduler. Each of three known
 * labels triggers one scheduler run method on a background task and is reported as handled; any
 * other label is reported as not handled by returning false.
 */
using Common.Logging;
using AlneBex.Client.Transport;
using AlneBex.ServiceModel.Transport;
using Portal2.Module.Jobs;
using System.Threading.Tasks;

namespace Portal2.Module.Transport
{
    public class Portal2ModuleTransportMessageHandler : ITransportMessageHandler
    {
        private readonly ILog _logger;
        /// <summary>
        /// Bound in singleton scope by Portal2Module, so every handler instance calls the same
        /// scheduler object.
        /// </summary>
        private readonly IPortal2JobScheduler _portal2JobScheduler;

        public Portal2ModuleTransportMessageHandler(ILoggerFactoryAdapter loggerFactory, IPortal2JobScheduler portal2JobScheduler)
        {
            _logger = loggerFactory.GetLogger(GetType());
            _portal2JobScheduler = portal2JobScheduler;
        }

        public bool Handle(TransportMessage message, ITransportQueue transportQueue)
        {
            _logger.Trace("[Portal 2 Transport Message Handler] Checking if recieved message needs to be handled by OMX.");

            // Labels are compared with ordinary string equality, so they must match exactly,
            // including case; the transportQueue argument is not used.
            if (message.MessageLabel == "StartUnsyncedPaymentDownload")
            {
                _logger.Trace("[Portal 2 Transport Message Handler] Message is for Portal 2 module. Starting unsynced payment download if not running.");
                // The scheduler call runs on a thread-pool task, so Handle returns true at once
                // without waiting for the run or seeing any exception it throws.
                Task.Run(() => StartUnsyncedPaymentDownload());
                return true;
            }
            else if (message.MessageLabel == "StartOldRecurringPaymentDownload")
            {
                _logger.Trace("[Portal 2 Transport Message Handler] Message is for Portal 2 module. Starting APX 1.0 recurring payment download if not running.");
                Task.Run(() => StartOldRecurringPaymentDownload());
                return true;
            }
            else if (message.MessageLabel == "StartOldPayNowDownload")
            {
                _logger.Trace("[Portal 2 Transport Message Handler] Message is for Portal 2 module. Starting APX 1.0 PayNow download if not running.");
                Task.Run(() => StartOldPayNowDownload());
                return true;
            }
            else
            {
                _logger.Trace("[Portal 2 Transport Message Handler] Message not for Portal 2 module.");
                // Returning false tells the caller that this handler did not consume the message.
                return false;
            }
        }

        /// <summary>
        /// Each private wrapper only forwards to the matching scheduler method, giving the Task.Run
        /// calls in Handle a named target.
        /// </summary>
        private void StartUnsyncedPaymentDownload()
        {
            _portal2JobScheduler.RunUnsyncedPaymentDownloadJob();
        }

        private void StartOldRecurringPaymentDownload()
        {
            _portal2JobScheduler.RunOldRecurringPaymentDownloadJob();
        }

        private void StartOldPayNowDownload()
        {
            _portal2JobScheduler.RunOldPayNowDownloadJob();
        }
    }
}
