using AlneBex.Client.Azure;
using AlneBex.ServiceModel.Http.Requests;
using System.Threading.Tasks;

namespace AlneBex.Client.Relay
{
    public interface IHttpRelayListener
    {
        bool IsRunning { get; }

        void Initialize(IAzureResources azureResources);

        void Listen();

        void Stop();
    }

    public interface IHttpRelayClient
    {
        void Initialize(IAzureResources azureResources);

        /// <summary>Posts the request (and body, when given) to its route on the relay.</summary>
        Task<TResponse> PostAsync<TResponse>(IRestRequest request, object body);
    }
}
