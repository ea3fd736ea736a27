using System;
using System.IO;
using System.Linq;
using System.Runtime.Serialization.Formatters.Binary;
using System.Text;

namespace AlneBex.Client.Tcp
{
    public class PacketWriter : IPacketWriter
    {
        private static readonly BinaryFormatter formatter = new BinaryFormatter();

        private readonly Func<IPacket> packetFactory;

        public PacketWriter(Func<IPacket> packetFactory)
        {
            this.packetFactory = packetFactory;
        }

        public IPacket Write(object graph)
        {
            using (var stream = new MemoryStream())
            {
                var packet = packetFactory();

                formatter.Serialize(stream, graph);

                var bytes = stream.ToArray();

                packet.Bytes = BitConverter.GetBytes(Packet.PacketSignature).Concat(BitConverter.GetBytes(bytes.Length))
                    .Concat(bytes).ToArray();

                return packet;
            }
        }
    }
}
