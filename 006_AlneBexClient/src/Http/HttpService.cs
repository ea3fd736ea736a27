using AlneBex.Client.Helpers;
using AlneBex.ServiceModel.Http.Requests;
using System;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Threading.Tasks;

namespace AlneBex.Client.Http
{
    /// <summary>
    /// Sends REST requests as JSON: the subclass says where a request goes and which headers it
    /// carries; the body is always JSON (null when none is given), and an unsuccessful status
    /// throws HttpRequestException.
    /// </summary>
    public abstract class HttpService
    {
        private static readonly HttpClient client = new HttpClient();

        public async Task<TResponse> PostAsync<TResponse>(IRestRequest request, object body)
        {
            using (var message = new HttpRequestMessage(HttpMethod.Post, await GetUri(request)))
            {
                message.Content = body.ToJsonContent();
                await GetHeaders<TResponse>(message.Headers);
                using (var response = await client.SendAsync(message))
                {
                    response.EnsureSuccessStatusCode();
                    return await response.Content.ReadAsJsonAsync<TResponse>();
                }
            }
        }

        protected virtual Task GetHeaders<TResponse>(HttpRequestHeaders headers)
        {
            headers.Accept.Add(new MediaTypeWithQualityHeaderValue("application/json"));
            return Task.FromResult(0);
        }

        protected abstract Task<Uri> GetUri(IRestRequest request);

        /// <summary>
        /// The route with each {Name} replaced by the request's property of that name (any case),
        /// escaped for a URI.
        /// </summary>
        protected string InjectProperties(IRestRequest request, RequestRouteAttribute route)
        {
            return Regex.Replace(route.Route, @"\{(\w+)\}", match =>
            {
                var property = request.GetType().GetProperty(match.Groups[1].Value, BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase);
                return Uri.EscapeDataString(Convert.ToString(property?.GetValue(request)) ?? string.Empty);
            });
        }
    }
}
