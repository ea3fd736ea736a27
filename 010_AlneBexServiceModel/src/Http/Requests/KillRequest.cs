using System;

namespace AlneBex.ServiceModel.Http.Requests
{
    /// <summary>
    /// Asks every other service listening on the company's relay to stop; Initiator is the
    /// sender's own kill-switch id, which the sender's own switch ignores.
    /// </summary>
    [RequestRoute("kill/{Initiator}")]
    public class KillRequest : IRestRequest
    {
        public Guid Initiator { get; set; }
    }
}
