using Microsoft.Exchange.WebServices.Data;

namespace AlroLor.Module.Exchange_Web_Service
{
    public interface IEWSTraceListener
    {
        /// <summary>Has the service's requests and responses written to the module log.</summary>
        void SetTracer(ExchangeService service);
    }
}
