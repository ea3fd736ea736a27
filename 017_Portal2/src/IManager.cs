using System;
using System.Collections.Generic;
using System.IO;
using System.Threading.Tasks;
using LinqLayer;
using PortalServiceModel.ViewModels;
using static LinqLayer.PortalPaymentUtility;

namespace Portal2
{
    /// <summary>
    /// The portal calls of Manager (Manager.Instance).
    /// </summary>
    public interface IManager
    {
        bool IsPortal2Enabled();
        Task<bool> IsPortal2Authenticated();
        string GetFirmSubDomain();
        string GetLogoExt();
        string GetFirmSettingsURL();
        bool ValidateSubDomain(string subDomain, ref string validateErrorString);
        void CreateFirm(MyCompany myCompany);
        bool DeleteFirm();
        bool IsAPXEnabled();
        bool UpdateAPXSurchargeClient(bool surchargeClient);
        bool UploadAPXInfo(string merchantProfileID, string merchantID, bool apx2Enabled);
        bool DeleteAPXInfo();
        int CreateAPXPaymentMethod(int taxEntityID, APXPaymentInfo cardInfo);
        bool DeleteAPXPaymentMethod(int portal2ID);
        List<APXPaymentMethodDTO> GetAllAPXPaymentMethods();
        bool UpdateAPXFields(string merchantID);
        bool CreateTaxEntity(Contact contact);
        bool UpdateTaxEntity(Contact contact);
        bool DeleteTaxEntity(int taxEntityID);
        List<TaxEntityUserDTO> GetTaxEntityUsersForUser(string userEmail);
        bool LinkUserToTaxEntity(int taxEntityID, string emailAddress);
        bool RemoveUserFromTaxEntity(int taxEntityID, string emailAddress);
        List<UserDTO> GetAllUsers(int taxEntityID);
        List<UserDTO> GetAllUsersByFirm();
        bool CreateUser(string emailAddress, string firstName, string lastName);
        int CreateDocumentCategory(DocCategory documentCategory);
        void UpdateDocumentCategory(DocCategory documentCategory);
        bool DeleteDocumentCategory(int portalID);
        DocumentDTO CreateDocument(FileInfo file, int taxEntityID, int documentCategoryID, string fileName, string mediaType, bool skipEmail, int? year, int? projectID);
        List<DocumentDTO> GetAllDocuments();
        List<DocumentDTO> GetNewDocuments();
        List<DocumentDTO> GetAllDocuments(int taxEntityID);
        Stream DownloadDocument(string downloadURL);
        bool DeleteDocument(int taxEntityID, int documentID);
        bool UpdateDocument(FileInfo file, int portalID, int taxEntityID, int documentCategoryID, string fileName, string mediaType, int? year, int? projectID);
        bool UpdateDocumentDetails(int taxEntityID, int portalID, string fileName, bool autodownload, int? year, int? documentCategoryID, int? projectID);
        bool CreateInvoice(Invoice invoice, Stream pdfStream);
        bool UpdateInvoiceAndPDF(Invoice invoice, Stream pdfStream);
        bool UpdateInvoice(Invoice invoice, Func<Stream> funcInvoicePDFStream);
        bool DeleteInvoice(int taxEntityID, int invoicePortalID);
        List<PortalPayment> GetNewPaymentApplications();
        List<PortalPayment> GetNewPaymentApplicationsByInvoice(List<int> invoicePortalIDs);
        bool UploadPayment(Payment payment, Func<Invoice, Stream> funcInvoicePDFStream, Action<Contact> funcRefreshContact, Action<Invoice> funcRefreshInvoice);
        bool UploadPaymentApplication(PaymentInvoice paymentInvoice, int invoicePortalID);
        bool DeletePaymentApplication(int paymentApplicationPortalID, int invoicePortalID);
        string CreateQuestionnairePreview(int questionnaireID);
        List<RemoteQuestionnaireRequestResponseDTO> CreateRemoteQuestionnaire(int questionnaireID, List<CreateRemoteQuestionnaireRecipientDTO> recipientsInfo);
    }
}
