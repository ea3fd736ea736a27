using System;

namespace AlneBex.ServiceModel.Azure
{
    /// <summary>
    /// The kinds of cloud resource the sign-in service hands a company: its job queue, its HTTP
    /// relay and the hybrid connections its desktop clients reach it through.
    /// </summary>
    [Serializable]
    public enum ResourceType
    {
        Queue,
        HttpRelay,
        HybridConnection
    }
}
