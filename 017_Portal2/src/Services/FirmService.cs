using System;
using System.Net;
using AutoMapper;
using Common.Logging;
using LinqLayer;
using Newtonsoft.Json;
using Portal2.Tokens;
using PortalServiceModel.ViewModels;
using RestSharp;

namespace Portal2.Services
{
    /// <summary>
    /// The firm's own account on the portal under the firm route: creation (which hands back the
    /// API key), sign-in state, its site and its card-payment (APX) settings. Failures are logged at
    /// Debug level and reported through return values; only Create throws.
    /// </summary>
    public class FirmService : IFirmService
    {
        private readonly ILog logger = null;
        private readonly IMapper mapper;
        private readonly IRestClientService restClientService;
        private readonly ITokenService tokenService;
        private const string firmURLPrefix = "/firm";

        public FirmService(ILoggerFactoryAdapter loggerFactory, IMapper mapper, IRestClientService restClientService, ITokenService tokenService)
        {
            this.logger = loggerFactory.GetLogger(GetType().Name);
            this.mapper = mapper;
            this.restClientService = restClientService;
            this.tokenService = tokenService;
        }

        public bool IsPortal2Enabled()
        {
            return MyCompany.get_Cache(0).MyCompany2.Portal2Enabled;
        }

        public bool IsAPITokenAuthenticated()
        {
            return !string.IsNullOrEmpty(tokenService.GetToken(TokenType.API));
        }

        public string GetSubDomain()
        {
            return GetFirm()?.SubDomain;
        }

        public string GetLogoExt()
        {
            return GetFirm()?.LogoExt;
        }

        public string GetSettingsURL()
        {
            return GetFirm()?.SettingsURL;
        }

        public bool IsAPXEnabled()
        {
            return GetFirm()?.APXEnabled ?? false;
        }

        /// <summary>
        /// Asks the portal whether the subdomain is free; its refusal text goes to validateErrorString.
        /// </summary>
        public bool ValidateSubDomain(string subDomain, ref string validateErrorString)
        {
            try
            {
                IRestResponse response = this.restClientService.SendRequest($"{firmURLPrefix}/validatesubdomain?subDomain={Uri.EscapeDataString(subDomain ?? string.Empty)}", Method.GET, null);
                if (response.StatusCode == HttpStatusCode.OK)
                    return true;
                validateErrorString = response.StatusCode == HttpStatusCode.BadRequest ? response.Content : $"ValidateSubDomain request failed with status {response.StatusCode}: {response.StatusDescription}";
                return false;
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to validate subdomain {subDomain}.", ex);
                validateErrorString = ex.Message;
                return false;
            }
        }

        /// <summary>
        /// Creates the firm on the portal under the product's account number and returns its API key.
        /// </summary>
        public string Create(MyCompany myCompany)
        {
            CreateFirmDTO viewModel = this.mapper.Map<CreateFirmDTO>(myCompany);
            viewModel.AccountNumber = Convert.ToInt64(ScalarConnection.DLookup("prodCode", "tblMyCompanyInfo2", "fldCompanyID = 0"));

            IRestResponse createResponse = this.restClientService.SendRequest($"{firmURLPrefix}/createfirm", Method.POST, viewModel);
            if (createResponse.StatusCode != HttpStatusCode.OK)
                throw new Exception($"CreateFirm request failed with status {createResponse.StatusCode}: {createResponse.StatusDescription}");

            return JsonConvert.DeserializeObject<APICreds>(createResponse.Content).APIKey;
        }

        public bool Delete()
        {
            return Send("deletefirm", Method.DELETE, null);
        }

        public bool UpdateAPXSurchargeClient(bool surchargeClient)
        {
            return Send("updateapxsurchargeclient", Method.PUT, surchargeClient);
        }

        public bool UploadAPXInfo(string merchantProfileID, string merchantID, bool apx2Enabled)
        {
            return Send("uploadapxinfo", Method.POST, new FirmDTO { APXMerchantProfileID = merchantProfileID, APXMerchantID = merchantID, APX2Enabled = apx2Enabled });
        }

        public bool DeleteAPXInfo()
        {
            return Send("deleteapxinfo", Method.DELETE, null);
        }

        public bool UpdateAPXFields(string merchantID)
        {
            return Send("updateapxfields", Method.PUT, new FirmDTO { APXMerchantID = merchantID, APXUrl = MyCompany.get_Cache(0).MyCompany2.APXURL });
        }

        private FirmDTO GetFirm()
        {
            try
            {
                IRestResponse response = this.restClientService.SendRequestWithAPIAuthorization($"{firmURLPrefix}/getfirm", Method.GET, null);
                if (response.StatusCode != HttpStatusCode.OK)
                    throw new Exception($"GetFirm request failed with status {response.StatusCode}: {response.StatusDescription}");
                return JsonConvert.DeserializeObject<FirmDTO>(response.Content);
            }
            catch (Exception ex)
            {
                logger.Debug("Failed to get the firm.", ex);
                return null;
            }
        }

        private bool Send(string action, Method method, object body)
        {
            try
            {
                IRestResponse response = this.restClientService.SendRequestWithAPIAuthorization($"{firmURLPrefix}/{action}", method, body);
                if (response.StatusCode != HttpStatusCode.OK && response.StatusCode != HttpStatusCode.NoContent)
                    throw new Exception($"{action} request failed with status {response.StatusCode}: {response.StatusDescription}");
                return true;
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to {action}.", ex);
                return false;
            }
        }
    }
}
