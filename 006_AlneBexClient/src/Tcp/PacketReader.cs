using System;

namespace AlneBex.Client.Tcp
{
    public class PacketReader : IPacketReader
    {
        private readonly Func<IPacket> packetFactory;

        public PacketReader(Func<IPacket> packetFactory)
        {
            this.packetFactory = packetFactory;
        }

        public int Peek(byte[] bytes)
        {
            if (bytes.Length < 8)
                return 0;

            var length = BitConverter.ToInt32(bytes, 4);

            if (bytes.Length >= length + 8)
                return length + 8;

            return 0;
        }

        public IPacket Read(byte[] bytes)
        {
            if (Peek(bytes) == 0)
                return null;

            var packet = packetFactory();
            packet.Bytes = bytes;

            if (packet.Signature != Packet.PacketSignature)
            {
                throw new InvalidPacketException("Invalid packet signature...");
            }

            return packet;
        }
    }
}
