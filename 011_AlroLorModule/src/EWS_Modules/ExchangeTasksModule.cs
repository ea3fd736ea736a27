/*
 * Stores a logger and an Exchange service management utility handed in by the constructor.
 */
using Common.Logging;
using Microsoft.Exchange.WebServices.Data;

namespace AlroLor.Module.EWS_Modules
{
    public class ExchangeTasksModule : IExchangeTasksModule
    {
        ILog _logger;
        IExchangeServiceManagementUtility _exchangeServiceManagementUtility;
        /// <summary>
        /// Keeps both arguments exactly as given, without checking either for null.
        /// </summary>
        public ExchangeTasksModule(ILog logger, IExchangeServiceManagementUtility exchangeServiceManagementUtility)
        {
            _logger = logger;
            _exchangeServiceManagementUtility = exchangeServiceManagementUtility;
        }            
    }
}
