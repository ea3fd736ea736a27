/*
 * Identifies a client by application name and version, client type and Guid; reused inside the
 * connection messages.
 */
using System;

namespace AlneBex.ServiceModel.Transport.ToService
{
    [Serializable]
    [MessageLabel("Transport.Ack")]
    public class TransportAck
    {
        public string ApplicationName { get; set; }
        public string ApplicationVersion { get; set; }
        public TransportClientType ClientType { get; set; }
        public Guid ClientIdentifier { get; set; }
    }
}
