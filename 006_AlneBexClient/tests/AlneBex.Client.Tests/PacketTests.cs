using System;
using System.Linq;
using AlneBex.Client.Tcp;
using AlneBex.ServiceModel.Transport;
using Xunit;

namespace AlneBex.Client.Tests
{
    public class PacketTests
    {
        private readonly PacketWriter writer = new PacketWriter(() => new Packet());
        private readonly PacketReader reader = new PacketReader(() => new Packet());

        [Fact]
        public void APacketIsReadOnlyOnceItsWholeLengthHasArrived()
        {
            var bytes = writer.Write(new TransportMessage { MessageLabel = "PING" }).Bytes;

            Assert.Equal(bytes.Length - 8, BitConverter.ToInt32(bytes, 4));
            Assert.Equal(0, reader.Peek(bytes.Take(7).ToArray()));
            Assert.Null(reader.Read(bytes.Take(bytes.Length - 1).ToArray()));
            Assert.Equal(bytes.Length, reader.Peek(bytes.Concat(new byte[3]).ToArray()));
            Assert.Equal(Packet.PacketSignature, reader.Read(bytes).Signature);
        }

        [Fact]
        public void APacketWithAnotherSignatureIsRejected()
        {
            var bytes = writer.Write(new TransportMessage { MessageLabel = "PING" }).Bytes;
            bytes[0] ^= 0xFF;

            Assert.Throws<InvalidPacketException>(() => reader.Read(bytes));
        }
    }
}
