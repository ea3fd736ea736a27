using System;
using System.IO;
using System.Net;
using Common.Logging;
using LinqLayer;
using Newtonsoft.Json;
using Portal2.Tokens;
using PortalServiceModel.ViewModels;
using RestSharp;

namespace Portal2.Services
{
    /// <summary>
    /// Sends every portal request through one RestClient. Bodies go as JSON (Newtonsoft, the same
    /// serializer that reads the answers); a file goes as multipart form data with the JSON in the
    /// "model" field. The API bearer token comes from the token service, which renews it by signing
    /// in with the firm's API credentials.
    /// </summary>
    public class RestClientService : IRestClientService
    {
        private readonly ILog logger;
        private readonly ITokenService tokenService;
        private RestClient client;

        public RestClientService(ILoggerFactoryAdapter loggerFactory, ITokenService tokenService)
        {
            this.logger = loggerFactory.GetLogger(GetType().Name);
            this.tokenService = tokenService;
        }

        public void InitializeClientAndTokens(string url)
        {
            client = new RestClient(url);
            tokenService.SetTokenMethod(TokenType.API, FetchAPIToken);
        }

        /// <summary>
        /// Signs in with Manager.APICredsFactory's credentials, or else the API key and account
        /// number stored in SQL; null when the portal refuses them.
        /// </summary>
        private TokenItem FetchAPIToken()
        {
            APICreds creds = Manager.APICredsFactory != null ? Manager.APICredsFactory() : new APICreds
            {
                APIKey = Convert.ToString(ScalarConnection.DLookup("Portal2APIKey", "tblMyCompanyInfo2", "fldCompanyID = 0")),
                AccountNumber = Convert.ToInt64(ScalarConnection.DLookup("prodCode", "tblMyCompanyInfo2", "fldCompanyID = 0"))
            };
            IRestResponse response = SendRequest("/authenticate/apicredentials", Method.POST, creds);
            if (response.StatusCode != HttpStatusCode.OK)
            {
                logger.Debug($"Portal sign-in failed with status {response.StatusCode}: {response.StatusDescription}", response.ErrorException);
                return null;
            }
            LoginResponse login = JsonConvert.DeserializeObject<LoginResponse>(response.Content);
            return new TokenItem { Token = login.Token, Expiration = login.Expiration };
        }

        public IRestResponse SendRequest(string resource, Method method, object body)
        {
            var request = new RestRequest(resource, method);
            if (body != null)
                request.AddParameter("application/json", JsonConvert.SerializeObject(body), ParameterType.RequestBody);
            return client.Execute(request);
        }

        public IRestResponse SendRequestWithAPIAuthorization(string resource, Method method, object body)
        {
            var request = new RestRequest(resource, method);
            request.AddHeader("Authorization", $"Bearer {tokenService.GetToken(TokenType.API)}");
            if (body != null)
                request.AddParameter("application/json", JsonConvert.SerializeObject(body), ParameterType.RequestBody);
            return client.Execute(request);
        }

        public IRestResponse SendRequestWithFileStreamAndAPIAuthorization(string resource, Method method, object body, Stream fileStream, string fileName)
        {
            var request = new RestRequest(resource, method);
            request.AddHeader("Authorization", $"Bearer {tokenService.GetToken(TokenType.API)}");
            request.AddParameter("model", JsonConvert.SerializeObject(body));
            using (var content = new MemoryStream())
            {
                fileStream.CopyTo(content);
                request.AddFile("file", content.ToArray(), Path.GetFileName(fileName));
            }
            return client.Execute(request);
        }
    }
}
