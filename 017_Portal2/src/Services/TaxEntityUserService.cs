using System;
using System.Collections.Generic;
using System.Net;
using Common.Logging;
using Newtonsoft.Json;
using PortalServiceModel.ViewModels;
using RestSharp;

namespace Portal2.Services
{
    /// <summary>
    /// Links between portal users (by email) and the tax entities they may see, under the
    /// taxentityuser route.
    /// </summary>
    public class TaxEntityUserService : ITaxEntityUserService
    {
        private readonly ILog logger = null;
        private readonly IRestClientService restClientService;
        private const string taxEntityUserURLPrefix = "/taxentityuser";

        public TaxEntityUserService(ILoggerFactoryAdapter loggerFactory, IRestClientService restClientService)
        {
            this.logger = loggerFactory.GetLogger(GetType().Name);
            this.restClientService = restClientService;
        }

        public List<TaxEntityUserDTO> GetTaxEntityUsers(string userEmail)
        {
            try
            {
                IRestResponse response = this.restClientService.SendRequestWithAPIAuthorization($"{taxEntityUserURLPrefix}/gettaxentityusers?email={Uri.EscapeDataString(userEmail)}", Method.GET, null);
                if (response.StatusCode != HttpStatusCode.OK)
                    throw new Exception($"GetTaxEntityUsers request failed with status {response.StatusCode}: {response.StatusDescription}");
                return JsonConvert.DeserializeObject<List<TaxEntityUserDTO>>(response.Content);
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to get tax entities of user {userEmail}.", ex);
                return new List<TaxEntityUserDTO>();
            }
        }

        public bool Create(int taxEntityID, string emailAddress)
        {
            return Send("createtaxentityuser", Method.POST, taxEntityID, emailAddress, HttpStatusCode.OK);
        }

        /// <summary>
        /// A link already gone (404) counts as removed.
        /// </summary>
        public bool Delete(int taxEntityID, string emailAddress)
        {
            return Send("deletetaxentityuser", Method.DELETE, taxEntityID, emailAddress, HttpStatusCode.NotFound);
        }

        private bool Send(string action, Method method, int taxEntityID, string emailAddress, HttpStatusCode alsoAccepted)
        {
            try
            {
                IRestResponse response = this.restClientService.SendRequestWithAPIAuthorization(
                    $"{taxEntityUserURLPrefix}/{action}", method, new TaxEntityUserDTO { TaxEntity_ID = taxEntityID, Email = emailAddress });
                if (response.StatusCode != HttpStatusCode.OK && response.StatusCode != HttpStatusCode.NoContent && response.StatusCode != alsoAccepted)
                    throw new Exception($"{action} request failed with status {response.StatusCode}: {response.StatusDescription}");
                return true;
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to {action} for tax entity ID = {taxEntityID} and user {emailAddress}.", ex);
                return false;
            }
        }
    }
}
