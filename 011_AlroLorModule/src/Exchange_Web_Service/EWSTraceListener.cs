using Common.Logging;
using Microsoft.Exchange.WebServices.Data;

namespace AlroLor.Module.Exchange_Web_Service
{
    /// <summary>
    /// Writes the mail-server traffic to the module log at trace level; tracing is on only while
    /// that level is.
    /// </summary>
    public class EWSTraceListener : IEWSTraceListener, ITraceListener
    {
        private readonly ILog _logger;

        public EWSTraceListener(ILoggerFactoryAdapter loggerFactory)
        {
            _logger = loggerFactory.GetLogger(GetType());
        }

        public void SetTracer(ExchangeService service)
        {
            service.TraceListener = this;
            service.TraceFlags = TraceFlags.All;
            service.TraceEnabled = _logger.IsTraceEnabled;
        }

        public void Trace(string traceType, string traceMessage)
        {
            _logger.Trace(string.Format("[EWS] [{0}] {1}", traceType, traceMessage));
        }
    }
}
