using System;

namespace AlneBex.Client.Relay.KillSwitch
{
    public delegate void KillEventHandler(Guid initiator);

    /// <summary>
    /// Raised when another instance listening on the same relay asks this one to stop.
    /// </summary>
    public interface IHttpKillSwitch
    {
        event KillEventHandler KillEvent;

        /// <summary>This instance's id, sent with its own kill requests.</summary>
        Guid Me { get; }

        void Fire(Guid initiator);
    }
}
