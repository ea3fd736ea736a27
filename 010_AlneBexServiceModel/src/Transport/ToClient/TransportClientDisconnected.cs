/*
 * Wraps one client's TransportAck under the Transport.ClientDisconnected label.
 */
using AlneBex.ServiceModel.Transport.ToService;
using System;

namespace AlneBex.ServiceModel.Transport.ToClient
{
    [Serializable]
    [MessageLabel("Transport.ClientDisconnected")]
    public class TransportClientDisconnected
    {
        public TransportAck ClientAck { get; set; }
    }
}
