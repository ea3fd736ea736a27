using AlneBex.Client.Azure;
using AlneBex.ServiceModel.Transport;
using System;
using System.Collections.Generic;

namespace AlneBex.Client.Transport
{
    /// <summary>
    /// Accepts the desktop clients' connections and routes their messages.
    /// </summary>
    public interface ITransportListener : ITransportQueue
    {
        bool IsRunning { get; }

        event EventHandler<TransportMessageReceivedEventArgs> MessageReceived;

        void Initialize(IAzureResources azureResources);

        void Listen();

        void Stop();

        void Register(ITransportMessageHandler handler);

        void Register(IEnumerable<ITransportMessageHandler> handlers);
    }

    /// <summary>
    /// Sends a message to the connected clients its To and RespondBackTo name.
    /// </summary>
    public interface ITransportQueue
    {
        void EnqueueMessage(TransportMessage message);
    }

    /// <summary>
    /// Returns true when it took a message meant for the service; replies go through the queue.
    /// </summary>
    public interface ITransportMessageHandler
    {
        bool Handle(TransportMessage message, ITransportQueue transportQueue);
    }

    public class TransportMessageReceivedEventArgs : EventArgs
    {
        public TransportMessageReceivedEventArgs(TransportMessage message)
        {
            Message = message;
        }

        public TransportMessage Message { get; }
    }
}
