using AlneBex.Client.Tcp;
using AlneBex.ServiceModel.Transport;
using AlneBex.ServiceModel.Transport.ToService;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;

namespace AlneBex.Client.Transport.Transporters
{
    /// <summary>
    /// A client connection over a relay stream. Bytes are received in the background; Read cuts
    /// them into packets, Write sends the enqueued messages. A packet with a bad signature, a
    /// failed write or the end of the stream leaves the connection not Connected.
    /// </summary>
    public class TransportConnection : ITransportConnection
    {
        private readonly IPacketReader packetReader;
        private readonly IPacketWriter packetWriter;
        private readonly object sync = new object();
        private readonly List<byte> received = new List<byte>();
        private readonly Queue<IPacket> packets = new Queue<IPacket>();
        private readonly Queue<TransportMessage> outgoing = new Queue<TransportMessage>();
        private Stream stream;
        private volatile bool connected;

        public TransportConnection(IPacketReader packetReader, IPacketWriter packetWriter)
        {
            this.packetReader = packetReader;
            this.packetWriter = packetWriter;
        }

        public bool Connected => connected;

        public bool Acknowledged => Acknowledgement != null;

        public TransportAck Acknowledgement { get; set; }

        public bool HasUnreadPackets
        {
            get
            {
                lock (sync)
                {
                    return packets.Count > 0;
                }
            }
        }

        public void Initialize(Stream stream)
        {
            this.stream = stream;
            connected = true;
            Task.Run(() => ReceiveAsync());
        }

        public void Read()
        {
            lock (sync)
            {
                int size;
                while (connected && (size = packetReader.Peek(received.ToArray())) > 0)
                {
                    var bytes = received.Take(size).ToArray();
                    received.RemoveRange(0, size);
                    try
                    {
                        packets.Enqueue(packetReader.Read(bytes));
                    }
                    catch (InvalidPacketException)
                    {
                        Close();
                    }
                }
            }
        }

        public void Write()
        {
            lock (sync)
            {
                try
                {
                    while (connected && outgoing.Count > 0)
                    {
                        var bytes = packetWriter.Write(outgoing.Dequeue()).Bytes;
                        stream.Write(bytes, 0, bytes.Length);
                    }
                    stream.Flush();
                }
                catch (Exception e) when (e is IOException || e is ObjectDisposedException)
                {
                    connected = false;
                }
            }
        }

        public IPacket Dequeue()
        {
            lock (sync)
            {
                return packets.Dequeue();
            }
        }

        public void Enqueue(TransportMessage message)
        {
            lock (sync)
            {
                outgoing.Enqueue(message);
            }
        }

        public void Close()
        {
            connected = false;
            stream?.Close();
        }

        public void Dispose()
        {
            stream?.Dispose();
        }

        private async Task ReceiveAsync()
        {
            var buffer = new byte[8192];
            while (connected)
            {
                int count;
                try
                {
                    count = await stream.ReadAsync(buffer, 0, buffer.Length);
                }
                catch (Exception e) when (e is IOException || e is ObjectDisposedException)
                {
                    count = 0;
                }
                if (count == 0)
                {
                    connected = false;
                    return;
                }
                lock (sync)
                {
                    received.AddRange(buffer.Take(count));
                }
            }
        }
    }
}
