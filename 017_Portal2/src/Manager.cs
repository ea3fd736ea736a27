/*
 * Manager is a process-wide facade over a set of portal service interfaces. It gets each service
 * from a Ninject kernel or through its public constructor, and it gives the REST client its base
 * address once, during construction. Most public methods then pass their arguments straight to the
 * matching service and return its result. The document methods pack their arguments into DTOs
 * first and turn non-positive year and project values into null. Callers reach the object through
 * the static Instance property, and the public constructor overwrites that shared instance.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Http;
using System.Threading.Tasks;
using LinqLayer;
using Newtonsoft.Json;
using Ninject;
using Portal2.Bootstrapper;
using Portal2.Services;
using PortalServiceModel;
using PortalServiceModel.ViewModels;
using static LinqLayer.PortalPaymentUtility;

namespace Portal2
{
    /// <summary>
    /// Implements IManager with one readonly reference per service, so those references are set
    /// only inside the two constructors and never change afterwards.
    /// </summary>
    public class Manager : IManager
    {
        /// <summary>
        /// Shared instance, created lazily by Instance or overwritten by the public constructor.
        /// </summary>
        private static Manager _instance;

        public static Func<PortalServiceModel.ViewModels.APICreds> APICredsFactory { get; set; }

        /// <summary>
        /// Fallback base address for the registry lookup in the private constructor; the
        /// constructor appends /api to whichever value it ends up with.
        /// </summary>
        private const string Portal2Endpoint = "https://api.docs-hub.example";

        /// <summary>
        /// Set only by the private constructor; the testing constructor leaves it null, and nothing
        /// here reads it after construction.
        /// </summary>
        private readonly IKernel kernel;
        private readonly IFirmService firmService;
        private readonly ITaxEntityService taxEntityService;
        private readonly ITaxEntityUserService taxEntityUserService;
        private readonly IUserService userService;
        private readonly IDocumentCategoryService documentCategoryService;
        private readonly IDocumentService documentService;
        private readonly IBillingService billingService;
        private readonly IAPXPaymentMethodService apxPaymentMethodService;
        private readonly IQuestionnaireService questionnaireService;
        private readonly IRestClientService restClientService;

        /// <summary>
        /// Returns the shared Manager and builds it with the private constructor on first access.
        /// If the public constructor has already run, Instance returns that object and never builds
        /// a kernel.
        /// </summary>
        public static IManager Instance
        {
            get
            {
                if (_instance == null)
                    _instance = new Manager();

                return _instance;
            }
        }

        private Manager()
        {
            // Everything else in this constructor depends on this kernel, so the bootstrapper call
            // has to come first.
            kernel = Portal2Bootstrapper.Initialize();

            taxEntityService = kernel.Get<ITaxEntityService>();
            userService = kernel.Get<IUserService>();
            taxEntityUserService = kernel.Get<ITaxEntityUserService>();
            documentCategoryService = kernel.Get<IDocumentCategoryService>();
            documentService = kernel.Get<IDocumentService>();
            billingService = kernel.Get<IBillingService>();
            apxPaymentMethodService = kernel.Get<IAPXPaymentMethodService>();
            questionnaireService = kernel.Get<IQuestionnaireService>();
            restClientService = kernel.Get<IRestClientService>();
            // The registry value, or the constant when no value is stored, gets "/api" appended
            // as-is, so a stored value ending in a slash would produce a double slash before api.
            string url = LinqLayer.RegistrySettings.GetRegistryValue<string>("Portal2Endpoint", Portal2Endpoint) + "/api";
            // Every service that calls the API goes through this client, so it must be initialized
            // before any forwarding method runs; here that happens before firmService is resolved.
            restClientService.InitializeClientAndTokens(url);

            firmService = kernel.Get<IFirmService>();
        }

        /// <summary>
        /// Constructor used for unit testing purposes
        /// </summary>
        public Manager(IFirmService firmService,
                       ITaxEntityService taxEntityService,
                       ITaxEntityUserService taxEntityUserService,
                       IUserService userService,
                       IDocumentCategoryService documentCategoryService,
                       IDocumentService documentService,
                       IBillingService billingService,
                       IAPXPaymentMethodService apxPaymentMethodService,
                       IQuestionnaireService questionnaireService,
                       IRestClientService restClientService,
                       string clientURL)
        {
            this.taxEntityService = taxEntityService;
            this.taxEntityUserService = taxEntityUserService;
            this.userService = userService;
            this.documentCategoryService = documentCategoryService;
            this.documentService = documentService;
            this.billingService = billingService;
            this.apxPaymentMethodService = apxPaymentMethodService;
            this.questionnaireService = questionnaireService;
            this.restClientService = restClientService;
            // Unlike the private constructor, the given URL is used exactly as passed, with no
            // registry lookup and no /api suffix.
            this.restClientService.InitializeClientAndTokens(clientURL);

            this.firmService = firmService;

            // Registers this object as the shared instance, so later Instance calls return it
            // rather than building a kernel-backed Manager; each new construction replaces the one
            // before.
            _instance = this;
        }

        #region Enumerated methods

        #region 0. AUTH

        public bool IsPortal2Enabled()
        {
            return firmService.IsPortal2Enabled();
        }

        public async Task<bool> IsPortal2Authenticated()
        {
            // Runs the token check on a thread-pool thread so the synchronous service call does
            // not block the caller.
            var isAPITokenAuthenticated = Task.Run(() => firmService.IsAPITokenAuthenticated());
            // The continuation reads Result only when the task ran to completion, so a faulted or
            // canceled check yields false rather than an exception.
            return await isAPITokenAuthenticated.ContinueWith(t => t.Status == TaskStatus.RanToCompletion ? t.Result : false);
        }

        public string GetFirmSubDomain()
        {
            return firmService.GetSubDomain();
        }

        public string GetLogoExt()
        {
            return firmService.GetLogoExt();
        }

        public string GetFirmSettingsURL()
        {
            return firmService.GetSettingsURL();
        }

        /// <summary>
        /// The service can write an error message into validateErrorString, and the caller's
        /// variable receives whatever text it sets.
        /// </summary>
        public bool ValidateSubDomain(string subDomain, ref string validateErrorString)
        {
            return firmService.ValidateSubDomain(subDomain, ref validateErrorString);
        }

        #endregion

        #region 1. FIRM (Was Previously "My Company")

        public void CreateFirm(MyCompany myCompany)
        {
            // The firm is created remotely first, and only then is the returned API key stored on
            // the MyCompany2 record and saved. If Create throws, the local record is left unsaved.
            var apiKey = firmService.Create(myCompany);
            myCompany.MyCompany2.Portal2APIKey = apiKey;
            myCompany.Save();
        }

        public bool DeleteFirm()
        {
            return firmService.Delete();
        }

        #region APX

        public bool IsAPXEnabled()
        {
            return firmService.IsAPXEnabled();
        }

        public bool UpdateAPXSurchargeClient(bool surchargeClient)
        {
            return firmService.UpdateAPXSurchargeClient(surchargeClient);
        }

        public bool UploadAPXInfo(string merchantProfileID, string merchantID, bool apx2Enabled)
        {
            return firmService.UploadAPXInfo(merchantProfileID, merchantID, apx2Enabled);
        }

        public bool DeleteAPXInfo()
        {
            return firmService.DeleteAPXInfo();
        }

        /// <summary>
        /// The int result comes straight from the payment method service, and it is keyed by the
        /// tax entity ID passed in.
        /// </summary>
        public int CreateAPXPaymentMethod(int taxEntityID, APXPaymentInfo cardInfo)
        {
            return apxPaymentMethodService.CreateAPXPaymentMethod(taxEntityID, cardInfo);
        }

        public bool DeleteAPXPaymentMethod(int portal2ID)
        {
            return apxPaymentMethodService.DeleteAPXPaymentMethod(portal2ID);
        }

        public List<APXPaymentMethodDTO> GetAllAPXPaymentMethods()
        {
            return apxPaymentMethodService.GetAllAPXPaymentMethods();
        }

        public bool UpdateAPXFields(string merchantID)
        {
            return firmService.UpdateAPXFields(merchantID);
        }
       
        #endregion

        #endregion - FIRM

        #region 2. TAX ENTITY (Was Previously "Client")

        /// <summary>
        /// Tax entities are created, updated and deleted from Contact objects or their IDs; the
        /// boolean result is whatever the service reports.
        /// </summary>
        public bool CreateTaxEntity(Contact contact)
        {
            return taxEntityService.Create(contact);
        }

        public bool UpdateTaxEntity(Contact contact)
        {
            return taxEntityService.Update(contact);
        }

        public bool DeleteTaxEntity(int taxEntityID)
        {
            return taxEntityService.Delete(taxEntityID);
        }

        #endregion - TAX ENTITY

        #region 3. TAX ENTITY USER (Was Previously "Contact")

        /// <summary>
        /// Looks up tax entity links by the user's email rather than by an ID.
        /// </summary>
        public List<TaxEntityUserDTO> GetTaxEntityUsersForUser(string userEmail)
        {
            return taxEntityUserService.GetTaxEntityUsers(userEmail);
        }

        public bool LinkUserToTaxEntity(int taxEntityID, string emailAddress)
        {
            return taxEntityUserService.Create(taxEntityID, emailAddress);
        }

        public bool RemoveUserFromTaxEntity(int taxEntityID, string emailAddress)
        {
            return taxEntityUserService.Delete(taxEntityID, emailAddress);
        }

        #endregion - TAX ENTITY USER

        #region 4. USER (Was Previously "Firm Contact")

        /// <summary>
        /// Scoped to one tax entity, whereas GetAllUsersByFirm returns the users of the whole firm.
        /// </summary>
        public List<UserDTO> GetAllUsers(int taxEntityID)
        {
            return userService.GetAll(taxEntityID);
        }

        public List<UserDTO> GetAllUsersByFirm()
        {
            return userService.GetAllByFirm();
        }

        public bool CreateUser(string emailAddress, string firstName, string lastName)
        {
            return userService.Create(emailAddress, firstName, lastName);
        }

        #endregion - USER

        #region 5. DOC CATEGORY

        /// <summary>
        /// Returns the int produced by the service; DeleteDocumentCategory, by contrast, takes a
        /// portal ID.
        /// </summary>
        public int CreateDocumentCategory(DocCategory documentCategory)
        {
            return documentCategoryService.Create(documentCategory);
        }

        public void UpdateDocumentCategory(DocCategory documentCategory)
        {
            documentCategoryService.Update(documentCategory);
        }

        public bool DeleteDocumentCategory(int portalID)
        {
            return documentCategoryService.Delete(portalID);
        }

        #endregion - DOC CATEGORY

        #region 6. DOCUMENT

        public DocumentDTO CreateDocument(FileInfo file, int taxEntityID, int documentCategoryID, string fileName, string mediaType, bool skipEmail, int? year, int? projectID)
        {
            // The lifted comparison year > 0 is false for null, so a null, 0 or negative year
            // becomes null. For example, projectID 12 stays 12, while projectID 0 becomes null.
            // IsUploading true and Autodownload false are fixed for every new document.
            var createDocument = new CreateDocumentDTO
            {
                TaxEntity_ID = taxEntityID,
                DocumentCategory_ID = documentCategoryID,
                FileName = fileName,
                MediaType = mediaType,
                Year = year > 0 ? year : null,
                IsUploading = true,
                SkipEmail = skipEmail,
                Project_ID = projectID > 0 ? projectID : null,
                Autodownload = false
            };
            return documentService.CreateDocument(file, createDocument);
        }

        /// <summary>
        /// This overload takes no filter, whereas GetAllDocuments(int) limits the results to one
        /// tax entity.
        /// </summary>
        public List<DocumentDTO> GetAllDocuments()
        {
            return documentService.GetAllDocuments();
        }

        public List<DocumentDTO> GetNewDocuments()
        {
            return documentService.GetNewDocuments();
        }

        public List<DocumentDTO> GetAllDocuments(int taxEntityID)
        {
            return documentService.GetAllDocuments(taxEntityID);
        }

        /// <summary>
        /// Hands back the service's stream unchanged; this method neither reads nor disposes it.
        /// </summary>
        public Stream DownloadDocument(string downloadURL)
        {
            return documentService.DownloadDocument(downloadURL);
        }

        public bool DeleteDocument(int taxEntityID, int documentID)
        {
            return documentService.DeleteDocument(taxEntityID, documentID);
        }

        public bool UpdateDocument(FileInfo file, int portalID, int taxEntityID, int documentCategoryID, string fileName, string mediaType, int? year, int? projectID)
        {
            // Maps year and project to null the same way CreateDocument does. portalID becomes the
            // DTO's ID, and no upload or autodownload flag is set here.
            var document = new UpdateDocumentDTO
            {
                ID = portalID,
                TaxEntity_ID = taxEntityID,
                DocumentCategory_ID = documentCategoryID,
                FileName = fileName,
                MediaType = mediaType,
                Year = year > 0 ? year : null,
                Project_ID = projectID > 0 ? projectID : null
            };

            return documentService.UpdateDocument(file, document);
        }

        public bool UpdateDocumentDetails(int taxEntityID, int portalID, string fileName, bool autodownload, int? year, int? documentCategoryID, int? projectID)
        {
            // documentCategoryID is passed through unfiltered, so a null or 0 reaches the DTO as
            // given, unlike year and projectID.
            var document = new UpdateDocumentDetailsDTO
            {
                Document_ID = portalID,
                TaxEntity_ID = taxEntityID,
                Filename = fileName,
                Autodownload = autodownload,
                Year = year > 0 ? year : null,
                DocumentCategory_ID = documentCategoryID,
                Project_ID = projectID > 0 ? projectID : null
            };

            return documentService.UpdateDocumentDetails(document);
        }

        #endregion - DOCUMENT

        #region 7. BILLING

        /// <summary>
        /// Takes an already-open PDF stream, as UpdateInvoiceAndPDF does.
        /// </summary>
        public bool CreateInvoice(Invoice invoice, Stream pdfStream)
        {
            return billingService.CreateInvoice(invoice, pdfStream);
        }

        public bool UpdateInvoiceAndPDF(Invoice invoice, Stream pdfStream)
        {
            return billingService.UpdateInvoiceAndPDF(invoice, pdfStream);
        }

        /// <summary>
        /// The PDF is supplied as a factory, so the billing service decides whether and when to
        /// open it.
        /// </summary>
        public bool UpdateInvoice(Invoice invoice, Func<Stream> funcInvoicePDFStream)
        {
            return billingService.UpdateInvoice(invoice, funcInvoicePDFStream);
        }

        public bool DeleteInvoice(int taxEntityID, int invoicePortalID)
        {
            return billingService.DeleteInvoice(taxEntityID, invoicePortalID);
        }

        public List<PortalPayment> GetNewPaymentApplications()
        {
            return billingService.GetNewPaymentApplications();
        }
        
        /// <summary>
        /// Narrows the new payment applications to the given invoice portal IDs; the list is passed
        /// through unchanged.
        /// </summary>
        public List<PortalPayment> GetNewPaymentApplicationsByInvoice(List<int> invoicePortalIDs)
        {
            return billingService.GetNewPaymentApplicationsByInvoice(invoicePortalIDs);
        }

        /// <summary>
        /// Passes three callbacks: one produces the PDF for an invoice, and the other two refresh a
        /// contact and an invoice. When they run is up to the billing service.
        /// </summary>
        public bool UploadPayment(Payment payment, Func<Invoice, Stream> funcInvoicePDFStream, Action<Contact> funcRefreshContact, Action<Invoice> funcRefreshInvoice)
        {
            return billingService.UploadPayment(payment, funcInvoicePDFStream, funcRefreshContact, funcRefreshInvoice);
        }

        /// <summary>
        /// Links one payment-invoice record to the invoice identified by its portal ID.
        /// </summary>
        public bool UploadPaymentApplication(PaymentInvoice paymentInvoice, int invoicePortalID)
        {
            return billingService.UploadPaymentApplication(paymentInvoice, invoicePortalID); 
        }

        /// <summary>
        /// Both portal IDs are needed to identify the application being removed.
        /// </summary>
        public bool DeletePaymentApplication(int paymentApplicationPortalID, int invoicePortalID)
        {
            return billingService.DeletePaymentApplication(paymentApplicationPortalID, invoicePortalID);
        }

        #endregion - BILLING

        #region 8. QUESTIONNAIRE

        /// <summary>
        /// Returns the string produced by the questionnaire service for the given questionnaire.
        /// </summary>
        public string CreateQuestionnairePreview(int questionnaireID)
        {
            return questionnaireService.CreateQuestionnairePreview(questionnaireID);
        }

        /// <summary>
        /// Sends the whole recipient list in one call and returns the service's list of request
        /// responses.
        /// </summary>
        public List<RemoteQuestionnaireRequestResponseDTO> CreateRemoteQuestionnaire(int questionnaireID, List<CreateRemoteQuestionnaireRecipientDTO> recipientsInfo)
        {
            return questionnaireService.CreateRemoteQuestionnaire(questionnaireID, recipientsInfo);
        }
        #endregion - QUESTIONNAIRE

        #endregion
    }
}
