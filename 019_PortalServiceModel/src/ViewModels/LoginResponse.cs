using System;

namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// The portal's answer to a sign-in: the bearer token for later calls and when it expires (UTC).
    /// </summary>
    public class LoginResponse
    {
        public string Token { get; set; }
        public DateTime Expiration { get; set; }
    }
}
