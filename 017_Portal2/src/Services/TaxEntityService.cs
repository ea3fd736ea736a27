using System;
using System.Net;
using AutoMapper;
using Common.Logging;
using LinqLayer;
using Newtonsoft.Json;
using PortalServiceModel.ViewModels;
using RestSharp;

namespace Portal2.Services
{
    /// <summary>
    /// Clients (tax entities) on the portal under the taxentity route. A new entity's portal ID is
    /// stored on the contact (TaxEntityID) and the contact saved.
    /// </summary>
    public class TaxEntityService : ITaxEntityService
    {
        private readonly ILog logger = null;
        private readonly IMapper mapper;
        private readonly IRestClientService restClientService;
        private const string taxEntityURLPrefix = "/taxentity";

        public TaxEntityService(ILoggerFactoryAdapter loggerFactory, IMapper mapper, IRestClientService restClientService)
        {
            this.logger = loggerFactory.GetLogger(GetType().Name);
            this.mapper = mapper;
            this.restClientService = restClientService;
        }

        public bool Create(Contact contact)
        {
            try
            {
                CreateTaxEntityDTO viewModel = this.mapper.Map<CreateTaxEntityDTO>(contact);
                viewModel.Firm_AccountNumber = Convert.ToInt64(ScalarConnection.DLookup("prodCode", "tblMyCompanyInfo2", "fldCompanyID = 0"));

                IRestResponse createResponse = this.restClientService.SendRequestWithAPIAuthorization($"{taxEntityURLPrefix}/post", Method.POST, viewModel);
                if (createResponse.StatusCode != HttpStatusCode.OK)
                    throw new Exception($"CreateTaxEntity request failed with status {createResponse.StatusCode}: {createResponse.StatusDescription}");

                contact.TaxEntityID = JsonConvert.DeserializeObject<UpdateTaxEntityDTO>(createResponse.Content).ID;
                contact.Save();
                return true;
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to create tax entity for contact with ID = {contact.ContactID}.", ex);
                return false;
            }
        }

        public bool Update(Contact contact)
        {
            try
            {
                UpdateTaxEntityDTO viewModel = this.mapper.Map<UpdateTaxEntityDTO>(contact);
                IRestResponse updateResponse = this.restClientService.SendRequestWithAPIAuthorization($"{taxEntityURLPrefix}/put", Method.PUT, viewModel);
                if (updateResponse.StatusCode != HttpStatusCode.OK && updateResponse.StatusCode != HttpStatusCode.NoContent)
                    throw new Exception($"UpdateTaxEntity request failed with status {updateResponse.StatusCode}: {updateResponse.StatusDescription}");
                return true;
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to update tax entity with ID = {contact.TaxEntityID}.", ex);
                return false;
            }
        }

        /// <summary>
        /// An entity already gone from the portal (404) counts as deleted.
        /// </summary>
        public bool Delete(int taxEntityID)
        {
            try
            {
                IRestResponse deleteResponse = this.restClientService.SendRequestWithAPIAuthorization($"{taxEntityURLPrefix}/delete?taxEntityID={taxEntityID}", Method.DELETE, null);
                if (deleteResponse.StatusCode != HttpStatusCode.OK &&
                    deleteResponse.StatusCode != HttpStatusCode.NoContent &&
                    deleteResponse.StatusCode != HttpStatusCode.NotFound)
                    throw new Exception($"DeleteTaxEntity request failed with status {deleteResponse.StatusCode}: {deleteResponse.StatusDescription}");
                return true;
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to delete tax entity with ID = {taxEntityID}.", ex);
                return false;
            }
        }
    }
}
