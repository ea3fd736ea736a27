using AlneBex.Client.Tcp;
using AlneBex.ServiceModel.Transport;
using AlneBex.ServiceModel.Transport.ToService;
using System;
using System.IO;

namespace AlneBex.Client.Transport
{
    /// <summary>
    /// One client's connection. Read parses what arrived into packets, Write sends what was
    /// enqueued; both are called from the listener's loop.
    /// </summary>
    public interface ITransportConnection : IDisposable
    {
        bool Connected { get; }

        /// <summary>True once the client has introduced itself with a Transport.Ack.</summary>
        bool Acknowledged { get; }

        TransportAck Acknowledgement { get; set; }

        bool HasUnreadPackets { get; }

        void Initialize(Stream stream);

        void Read();

        void Write();

        IPacket Dequeue();

        void Enqueue(TransportMessage message);

        void Close();
    }
}
