namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// The portal's answer to a sign-in: the bearer token for later calls.
    /// </summary>
    public class LoginResponse
    {
        public string Token { get; set; }
    }
}
