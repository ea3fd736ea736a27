using System;

namespace AlneBex.ServiceModel.Transport
{
    /// <summary>
    /// Who a transport message is for. Each client kind is one bit, so a message can be
    /// addressed to several kinds at once; None means every connected client.
    /// </summary>
    [Flags]
    [Serializable]
    public enum TransportClientType
    {
        None = 0,
        Service = 1,
        OTXConfigurationApp = 1 << 1,
        OutlookTime = 1 << 2,
        MainClient_To_Server_and_Server_Self = 1 << 3,
        AlneBex = 1 << 4,
        CorpApp = 1 << 5,
        PortalWebService = 1 << 6,
        ConnectOTWatcherClient = 1 << 7,
        OTW = 1 << 8,
        OTClientW = 1 << 9,
        Flex = 1 << 10,
        NewTransport = 1 << 11,
    }
}
