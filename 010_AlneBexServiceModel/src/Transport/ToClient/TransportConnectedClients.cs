/*
 * Carries a TransportAck array under the Transport.ConnectedClients label; null until assigned.
 */
using AlneBex.ServiceModel.Transport.ToService;
using System;

namespace AlneBex.ServiceModel.Transport.ToClient
{
    [Serializable]
    [MessageLabel("Transport.ConnectedClients")]
    public class TransportConnectedClients
    {
        public TransportAck[] Clients { get; set; }
    }
}
