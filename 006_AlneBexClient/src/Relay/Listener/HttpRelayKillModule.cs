using Nancy;
using AlneBex.Client.Relay.KillSwitch;
using System;

namespace AlneBex.Client.Relay.Listener
{
    public class HttpRelayKillModule : NancyModule
    {
        public HttpRelayKillModule(IHttpKillSwitch killSwitch) : base("kill")
        {
            // A non-GUID initiator makes the Guid constructor throw before Fire is reached.
            Post["/{initiator}"] = x => { killSwitch.Fire(new Guid(x.Initiator)); return true; };
        }
    }
}
