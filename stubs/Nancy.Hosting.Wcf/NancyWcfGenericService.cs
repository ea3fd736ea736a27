// Stand-in for Nancy.Hosting.Wcf (not served here): one WCF web operation takes every request
// below the endpoint's address and hands it to the Nancy engine. The response is a stream, which
// Mono's WCF web host supports.
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.ServiceModel;
using System.ServiceModel.Web;
using Nancy.Bootstrapper;
using Nancy.IO;

namespace Nancy.Hosting.Wcf
{
    [ServiceContract]
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.Single, ConcurrencyMode = ConcurrencyMode.Multiple, AddressFilterMode = AddressFilterMode.Any)]
    public class NancyWcfGenericService
    {
        private readonly NancyEngine engine;

        public NancyWcfGenericService(INancyBootstrapper bootstrapper)
        {
            engine = new NancyEngine(bootstrapper);
        }

        [OperationContract]
        [WebInvoke(UriTemplate = "*", Method = "*")]
        public Stream HandleRequests(Stream requestBody)
        {
            var web = WebOperationContext.Current;
            var incoming = web.IncomingRequest;
            var match = incoming.UriTemplateMatch;

            var url = new Url
            {
                Path = "/" + match.RequestUri.AbsolutePath.Substring(match.BaseUri.AbsolutePath.Length).TrimStart('/'),
                Query = match.RequestUri.Query,
            };
            var headers = incoming.Headers.AllKeys.ToDictionary(k => k, k => (IEnumerable<string>)incoming.Headers.GetValues(k));
            var response = engine.HandleRequest(new Request(incoming.Method, url, new RequestStream(requestBody), headers)).Response;

            web.OutgoingResponse.StatusCode = (System.Net.HttpStatusCode)(int)response.StatusCode;
            web.OutgoingResponse.ContentType = response.ContentType;
            var body = new MemoryStream();
            response.Contents(body);
            body.Position = 0;
            return body;
        }
    }
}
