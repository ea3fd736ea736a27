using AlneBex.Client.Azure;
using Microsoft.ServiceBus.Messaging;
using System.Threading.Tasks;

namespace AlneBex.Client.Queue
{
    public interface IServiceBusQueue
    {
        bool IsRunning { get; }

        void Initialize(IAzureResources azureResources);

        IServiceBusQueue Register(IBrokeredMessageHandler handler);

        Task SendAsync(BrokeredMessage message);

        void Start();

        void Stop();
    }

    /// <summary>
    /// Returns true when it took the message; the queue then completes it and asks no other
    /// handler.
    /// </summary>
    public interface IBrokeredMessageHandler
    {
        bool Handle(BrokeredWrapper message);
    }
}
