using Newtonsoft.Json;
using System.Net.Http;
using System.Text;
using System.Threading.Tasks;

namespace AlneBex.Client.Helpers
{
    /// <summary>JSON bodies for the client's HTTP calls.</summary>
    public static class HttpContentExtensions
    {
        public static HttpContent ToJsonContent(this object body)
        {
            return new StringContent(JsonConvert.SerializeObject(body), Encoding.UTF8, "application/json");
        }

        public static async Task<T> ReadAsJsonAsync<T>(this HttpContent content)
        {
            return JsonConvert.DeserializeObject<T>(await content.ReadAsStringAsync());
        }
    }
}
