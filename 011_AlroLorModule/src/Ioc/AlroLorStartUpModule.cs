using Common.Logging;
using AlneBex.Client.Initialization;
using AlroLor.Module.Jobs;

namespace AlroLor.Module.Ioc
{
    /// <summary>Starts the Exchange jobs when the service starts and stops them when it stops.</summary>
    public class AlroLorStartUpModule : OTXModuleInitializer
    {
        private readonly ILog _logger;
        private readonly IExchangeJobScheduler _exchangeJobScheduler;

        public AlroLorStartUpModule(ILoggerFactoryAdapter loggerFactory, IExchangeJobScheduler exchangeJobScheduler)
        {
            _logger = loggerFactory.GetLogger(GetType());
            _exchangeJobScheduler = exchangeJobScheduler;
        }

        public override void Initialize()
        {
            _logger.Debug("[OMX] Starting the Exchange module.");
            _exchangeJobScheduler.StartAllJobs();
        }

        public override void Uninitialize()
        {
            _logger.Debug("[OMX] Stopping the Exchange module.");
            _exchangeJobScheduler.StopAllJobs();
        }
    }
}
