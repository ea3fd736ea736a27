using System;

namespace AlneBex.Client.Relay.KillSwitch
{
    public class HttpKillSwitch : IHttpKillSwitch
    {
        public HttpKillSwitch()
        {
            Me = Guid.NewGuid();
        }

        public event KillEventHandler KillEvent;

        public Guid Me { get; }

        /// <summary>
        /// Requests carrying this instance's own id are ignored, so an instance never kills itself
        /// with its own broadcast.
        /// </summary>
        public void Fire(Guid initiator)
        {
            if (!initiator.Equals(Me))
            {
                KillEvent?.Invoke(initiator);
            }
        }
    }
}
