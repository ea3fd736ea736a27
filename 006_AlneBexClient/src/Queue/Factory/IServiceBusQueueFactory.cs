using AlneBex.Client.Configuration;
using System.Threading.Tasks;

namespace AlneBex.Client.Queue.Factory
{
    public interface IServiceBusQueueFactory
    {
        Task<IServiceBusQueue> CreateQueueAsync(ICompanyConfiguration config);
    }
}
