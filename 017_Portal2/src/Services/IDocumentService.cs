using System.Collections.Generic;
using System.IO;
using PortalServiceModel.ViewModels;

namespace Portal2.Services
{
    public interface IDocumentService
    {
        DocumentDTO CreateDocument(FileInfo file, CreateDocumentDTO createDocument);
        List<DocumentDTO> GetAllDocuments();
        List<DocumentDTO> GetNewDocuments();
        List<DocumentDTO> GetAllDocuments(int taxEntityID);
        Stream DownloadDocument(string downloadURL);
        bool DeleteDocument(int taxEntityID, int documentID);
        bool UpdateDocument(FileInfo file, UpdateDocumentDTO document);
        bool UpdateDocumentDetails(UpdateDocumentDetailsDTO document);
    }
}
