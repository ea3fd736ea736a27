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
    /// The firm's document categories on the portal under the documentcategory route; a category
    /// is known there by its PortalID.
    /// </summary>
    public class DocumentCategoryService : IDocumentCategoryService
    {
        private readonly ILog logger = null;
        private readonly IMapper mapper;
        private readonly IRestClientService restClientService;
        private const string documentCategoryURLPrefix = "/documentcategory";

        public DocumentCategoryService(ILoggerFactoryAdapter loggerFactory, IMapper mapper, IRestClientService restClientService)
        {
            this.logger = loggerFactory.GetLogger(GetType().Name);
            this.mapper = mapper;
            this.restClientService = restClientService;
        }

        /// <summary>
        /// Returns the new category's portal ID, or 0 when it was not created.
        /// </summary>
        public int Create(DocCategory documentCategory)
        {
            try
            {
                CreateDocumentCategoryDTO viewModel = this.mapper.Map<CreateDocumentCategoryDTO>(documentCategory);
                IRestResponse response = this.restClientService.SendRequestWithAPIAuthorization($"{documentCategoryURLPrefix}/createdocumentcategory", Method.POST, viewModel);
                if (response.StatusCode != HttpStatusCode.OK)
                    throw new Exception($"CreateDocumentCategory request failed with status {response.StatusCode}: {response.StatusDescription}");
                return JsonConvert.DeserializeObject<DocumentCategoryDTO>(response.Content).ID;
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to create document category {documentCategory.Description}.", ex);
                return 0;
            }
        }

        public void Update(DocCategory documentCategory)
        {
            try
            {
                DocumentCategoryDTO viewModel = this.mapper.Map<DocumentCategoryDTO>(documentCategory);
                IRestResponse response = this.restClientService.SendRequestWithAPIAuthorization($"{documentCategoryURLPrefix}/updatedocumentcategory", Method.PUT, viewModel);
                if (response.StatusCode != HttpStatusCode.OK && response.StatusCode != HttpStatusCode.NoContent)
                    throw new Exception($"UpdateDocumentCategory request failed with status {response.StatusCode}: {response.StatusDescription}");
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to update document category with portal ID = {documentCategory.PortalID}.", ex);
            }
        }

        /// <summary>
        /// A category already gone from the portal (404) counts as deleted.
        /// </summary>
        public bool Delete(int portalID)
        {
            try
            {
                IRestResponse response = this.restClientService.SendRequestWithAPIAuthorization($"{documentCategoryURLPrefix}/deletedocumentcategory?id={portalID}", Method.DELETE, null);
                if (response.StatusCode != HttpStatusCode.OK &&
                    response.StatusCode != HttpStatusCode.NoContent &&
                    response.StatusCode != HttpStatusCode.NotFound)
                    throw new Exception($"DeleteDocumentCategory request failed with status {response.StatusCode}: {response.StatusDescription}");
                return true;
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to delete document category with portal ID = {portalID}.", ex);
                return false;
            }
        }
    }
}
