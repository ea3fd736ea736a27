using System.IO;
using RestSharp;

namespace Portal2.Services
{
    /// <summary>
    /// Sends requests to the portal API at the URL given to InitializeClientAndTokens.
    /// </summary>
    public interface IRestClientService
    {
        void InitializeClientAndTokens(string url);
        IRestResponse SendRequest(string resource, Method method, object body);
        IRestResponse SendRequestWithAPIAuthorization(string resource, Method method, object body);
        IRestResponse SendRequestWithFileStreamAndAPIAuthorization(string resource, Method method, object body, Stream fileStream, string fileName);
    }
}
