using System;

namespace AlneBex.Client.Tcp
{
    /// <summary>
    /// One frame on the wire: a 4-byte signature, a 4-byte payload length, then the payload.
    /// </summary>
    public interface IPacket
    {
        byte[] Bytes { get; set; }

        int Length { get; }

        int Signature { get; }
    }

    public interface IPacketReader
    {
        /// <summary>The size of the whole first packet in bytes, or 0 while it is incomplete.</summary>
        int Peek(byte[] bytes);

        IPacket Read(byte[] bytes);
    }

    public interface IPacketWriter
    {
        IPacket Write(object graph);
    }

    public class InvalidPacketException : Exception
    {
        public InvalidPacketException(string message) : base(message) { }
    }
}
