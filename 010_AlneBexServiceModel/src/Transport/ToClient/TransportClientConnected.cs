/*
 * Wraps one client's TransportAck under the Transport.ClientConnected label.
 */
using AlneBex.ServiceModel.Transport.ToService;
using System;

namespace AlneBex.ServiceModel.Transport.ToClient
{
    [Serializable]
    [MessageLabel("Transport.ClientConnected")]
    public class TransportClientConnected
    {
        public TransportAck ClientAck { get; set; }
    }
}
