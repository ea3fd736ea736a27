using Common.Logging;
using AlneBex.Client.Transport;
using System;
using System.Threading.Tasks;
using AlneBex.ServiceModel.Transport;
using AlneBex.ServiceModel.Transport.ToClient;
using AlneBex.ServiceModel.Transport.OTWCompanyInfo.ToService;
using AlneBex.ServiceModel.Transport.OTWCompanyInfo.ToClient;

namespace AlneBex.Service.Transport
{
    /// <summary>
    /// This handles the transport messages related to the OTX service
    /// </summary>
    public class OTXTransportMessageHandler : ITransportMessageHandler
    {
        /// <summary>
        /// Answers connection tests and WIP lock-date notices addressed to the OTX service.
        /// </summary>
        readonly ILog _logger;

        public OTXTransportMessageHandler(ILoggerFactoryAdapter loggerFactory)
        {
            _logger = loggerFactory.GetLogger(GetType());
        }

        /// <summary>
        /// Returning true means this handler took the message, and false means it did not. The work
        /// runs on a background task so Handle returns immediately, without waiting for the reply
        /// to be queued.
        /// </summary>
        public bool Handle(TransportMessage message, ITransportQueue transportQueue)
        {
            switch (message.MessageLabel)
            {
                case "Transport.TestOTXConnection":
                    _logger.Trace($"[OTX Transport Message Handler] Message is for OTX: {message.MessageLabel}.");
                    Task.Run(() => HandleTestOTXConnection(message as TransportMessage<TestOTXConnectionMessage>, transportQueue));
                    return true;
                case "WIPLockDateChanged":
                    _logger.Trace($"[OTX Transport Message Handler] Message is for OTX: {message.MessageLabel}.");
                    Task.Run(() => HandleWIPLockDateChangedMessage(message as TransportMessage<WIPLockDateChangedMessage>, transportQueue));
                    return true;
                default:
                    _logger.Trace($"[OTX Transport Message Handler] Message not for OTX.");
                    return false;
            }
        }

        private void HandleTestOTXConnection(TransportMessage<TestOTXConnectionMessage> testOTXConnectionMessage, ITransportQueue transportQueue)
        {
            // The reply goes to the configuration app and copies RespondBackTo from the request,
            // so the requester can match the reply to its test.
            TransportMessage<TransportClientConnected> message = new TransportMessage<TransportClientConnected>
            {
                To = TransportClientType.OTXConfigurationApp,
                RespondBackTo = testOTXConnectionMessage.RespondBackTo,
                Message = new TransportClientConnected()
            };

            transportQueue.EnqueueMessage(message);
        }

        private void HandleWIPLockDateChangedMessage(TransportMessage<WIPLockDateChangedMessage> wipLockDateChangedMessage, ITransportQueue transportQueue)
        {
            // This is a notice, not a reply, so RespondBackTo is empty. No data from the incoming
            // message is forwarded, because the app only needs to be told to refresh.
            TransportMessage<RefreshWIPLockDateMessage> message = new TransportMessage<RefreshWIPLockDateMessage>
            {
                To = TransportClientType.OTXConfigurationApp,
                RespondBackTo = Guid.Empty,
                Message = new RefreshWIPLockDateMessage()
            };

            transportQueue.EnqueueMessage(message);
        }
    }
}
