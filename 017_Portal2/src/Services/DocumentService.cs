using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using Common.Logging;
using Newtonsoft.Json;
using PortalServiceModel.ViewModels;
using RestSharp;

namespace Portal2.Services
{
    /// <summary>
    /// Documents of the firm's clients on the portal under the document route. Files go up with
    /// their details; they come down from the DownloadURL the portal gives each document. Lists are
    /// empty and other calls report false (or null) when a request fails.
    /// </summary>
    public class DocumentService : IDocumentService
    {
        private readonly ILog logger = null;
        private readonly IRestClientService restClientService;
        private const string documentURLPrefix = "/document";

        public DocumentService(ILoggerFactoryAdapter loggerFactory, IRestClientService restClientService)
        {
            this.logger = loggerFactory.GetLogger(GetType().Name);
            this.restClientService = restClientService;
        }

        public DocumentDTO CreateDocument(FileInfo file, CreateDocumentDTO createDocument)
        {
            try
            {
                IRestResponse response;
                using (FileStream stream = file.OpenRead())
                    response = this.restClientService.SendRequestWithFileStreamAndAPIAuthorization($"{documentURLPrefix}/createdocument", Method.POST, createDocument, stream, createDocument.FileName ?? file.Name);
                if (response.StatusCode != HttpStatusCode.OK)
                    throw new Exception($"CreateDocument request failed with status {response.StatusCode}: {response.StatusDescription}");
                return JsonConvert.DeserializeObject<DocumentDTO>(response.Content);
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to create document {file.FullName} for tax entity ID = {createDocument.TaxEntity_ID}.", ex);
                return null;
            }
        }

        public List<DocumentDTO> GetAllDocuments()
        {
            return GetDocuments($"{documentURLPrefix}/getalldocuments");
        }

        /// <summary>
        /// The documents still marked for download by the firm.
        /// </summary>
        public List<DocumentDTO> GetNewDocuments()
        {
            return GetDocuments($"{documentURLPrefix}/getnewdocuments");
        }

        public List<DocumentDTO> GetAllDocuments(int taxEntityID)
        {
            return GetDocuments($"{documentURLPrefix}/getalldocuments?taxEntityID={taxEntityID}");
        }

        /// <summary>
        /// The file behind a download address the portal handed out (which needs no token); the
        /// caller closes the stream.
        /// </summary>
        public Stream DownloadDocument(string downloadURL)
        {
            return WebRequest.Create(downloadURL).GetResponse().GetResponseStream();
        }

        /// <summary>
        /// A document already gone from the portal (404) counts as deleted.
        /// </summary>
        public bool DeleteDocument(int taxEntityID, int documentID)
        {
            try
            {
                IRestResponse response = this.restClientService.SendRequestWithAPIAuthorization($"{documentURLPrefix}/deletedocument?taxEntityID={taxEntityID}&documentID={documentID}", Method.DELETE, null);
                if (response.StatusCode != HttpStatusCode.OK &&
                    response.StatusCode != HttpStatusCode.NoContent &&
                    response.StatusCode != HttpStatusCode.NotFound)
                    throw new Exception($"DeleteDocument request failed with status {response.StatusCode}: {response.StatusDescription}");
                return true;
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to delete document with portal ID = {documentID} for tax entity ID = {taxEntityID}.", ex);
                return false;
            }
        }

        public bool UpdateDocument(FileInfo file, UpdateDocumentDTO document)
        {
            try
            {
                IRestResponse response;
                using (FileStream stream = file.OpenRead())
                    response = this.restClientService.SendRequestWithFileStreamAndAPIAuthorization($"{documentURLPrefix}/updatedocument", Method.PUT, document, stream, document.FileName ?? file.Name);
                if (response.StatusCode != HttpStatusCode.OK && response.StatusCode != HttpStatusCode.NoContent)
                    throw new Exception($"UpdateDocument request failed with status {response.StatusCode}: {response.StatusDescription}");
                return true;
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to update document with portal ID = {document.ID}.", ex);
                return false;
            }
        }

        public bool UpdateDocumentDetails(UpdateDocumentDetailsDTO document)
        {
            try
            {
                IRestResponse response = this.restClientService.SendRequestWithAPIAuthorization($"{documentURLPrefix}/updatedocumentdetails", Method.PUT, document);
                if (response.StatusCode != HttpStatusCode.OK && response.StatusCode != HttpStatusCode.NoContent)
                    throw new Exception($"UpdateDocumentDetails request failed with status {response.StatusCode}: {response.StatusDescription}");
                return true;
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to update details of document with portal ID = {document.Document_ID}.", ex);
                return false;
            }
        }

        private List<DocumentDTO> GetDocuments(string resource)
        {
            try
            {
                IRestResponse response = this.restClientService.SendRequestWithAPIAuthorization(resource, Method.GET, null);
                if (response.StatusCode != HttpStatusCode.OK)
                    throw new Exception($"{resource} request failed with status {response.StatusCode}: {response.StatusDescription}");
                return JsonConvert.DeserializeObject<List<DocumentDTO>>(response.Content);
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to get documents ({resource}).", ex);
                return new List<DocumentDTO>();
            }
        }
    }
}
