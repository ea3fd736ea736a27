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
    /// The firm's portal users under the user route. Lists are empty when the request fails.
    /// </summary>
    public class UserService : IUserService
    {
        private readonly ILog logger = null;
        private readonly IRestClientService restClientService;
        private const string userURLPrefix = "/user";

        public UserService(ILoggerFactoryAdapter loggerFactory, IRestClientService restClientService)
        {
            this.logger = loggerFactory.GetLogger(GetType().Name);
            this.restClientService = restClientService;
        }

        public List<UserDTO> GetAll(int taxEntityID)
        {
            return GetUsers($"{userURLPrefix}/getallusers?taxEntityID={taxEntityID}");
        }

        public List<UserDTO> GetAllByFirm()
        {
            return GetUsers($"{userURLPrefix}/getallusersbyfirm");
        }

        public bool Create(string emailAddress, string firstName, string lastName)
        {
            try
            {
                IRestResponse response = this.restClientService.SendRequestWithAPIAuthorization($"{userURLPrefix}/createuser", Method.POST,
                    new UserDTO { Email = emailAddress, FirstName = firstName, LastName = lastName });
                if (response.StatusCode != HttpStatusCode.OK && response.StatusCode != HttpStatusCode.NoContent)
                    throw new Exception($"CreateUser request failed with status {response.StatusCode}: {response.StatusDescription}");
                return true;
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to create user {emailAddress}.", ex);
                return false;
            }
        }

        private List<UserDTO> GetUsers(string resource)
        {
            try
            {
                IRestResponse response = this.restClientService.SendRequestWithAPIAuthorization(resource, Method.GET, null);
                if (response.StatusCode != HttpStatusCode.OK)
                    throw new Exception($"{resource} request failed with status {response.StatusCode}: {response.StatusDescription}");
                return JsonConvert.DeserializeObject<List<UserDTO>>(response.Content);
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to get users ({resource}).", ex);
                return new List<UserDTO>();
            }
        }
    }
}
