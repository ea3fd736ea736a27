using AlneBex.Client.Azure;
using AlneBex.Client.Configuration;
using AlneBex.Client.Helpers;
using AlneBex.Client.Utilities;
using System;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Threading.Tasks;

namespace AlneBex.Client.Authentication
{
    /// <summary>
    /// Signs the company in at the sign-in service (address from the SignInEndpoint setting) with
    /// its CId and name, then fetches its resources with the session's bearer token.
    /// </summary>
    public class AuthClient : IAuthClient
    {
        private static readonly HttpClient http = new HttpClient();
        private string accessToken;
        private DateTime accessTokenExpiresOn;

        public ICompanyConfiguration Configuration { get; private set; }

        public async Task SignInAsync(ICompanyConfiguration configuration)
        {
            Configuration = configuration;
            var content = new { configuration.CId, configuration.CompanyName }.ToJsonContent();
            using (var response = await http.PostAsync(new Uri(ClientSettings.SignInEndpoint, "signin"), content))
            {
                response.EnsureSuccessStatusCode();
                var session = await response.Content.ReadAsJsonAsync<Session>();
                accessToken = session.AccessToken;
                accessTokenExpiresOn = DateTime.UtcNow.AddSeconds(session.ExpiresIn);
            }
        }

        public async Task<ResourceGrant> GetResourcesAsync()
        {
            if (accessToken == null || DateTime.UtcNow >= accessTokenExpiresOn)
            {
                await SignInAsync(Configuration);
            }
            using (var request = new HttpRequestMessage(HttpMethod.Get, new Uri(ClientSettings.SignInEndpoint, "resources")))
            {
                request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", accessToken);
                using (var response = await http.SendAsync(request))
                {
                    response.EnsureSuccessStatusCode();
                    return await response.Content.ReadAsJsonAsync<ResourceGrant>();
                }
            }
        }

        private class Session
        {
            public string AccessToken { get; set; }

            public int ExpiresIn { get; set; }
        }
    }
}
