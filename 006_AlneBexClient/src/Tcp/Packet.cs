using System;

namespace AlneBex.Client.Tcp
{
    public class Packet : IPacket
    {
        public static readonly int PacketSignature = 1715004;

        public byte[] Bytes { get; set; }

        public int Length
        {
            get { return BitConverter.ToInt32(Bytes, 4); }
        }

        public int Signature
        {
            get { return BitConverter.ToInt32(Bytes, 0); }
        }
    }
}
