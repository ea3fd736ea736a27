using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using AutoMapper;
using Common.Logging;
using LinqLayer;
using static LinqLayer.PortalPaymentUtility;
using Newtonsoft.Json;
using PortalServiceModel.ViewModels;
using RestSharp;

namespace Portal2.Services
{
    /// <summary>
    /// Syncs invoices, their PDFs and payment applications with the portal under the billing route.
    /// Public methods catch their own exceptions, log at Debug level and return false or an empty
    /// list.
    /// </summary>
    public class BillingService : IBillingService
    {
        #region Member Variables

        private readonly ILog logger = null;
        private readonly IMapper mapper;
        private readonly IRestClientService restClientService;
        private readonly ITaxEntityService taxEntityService;
        private const string billingURLPrefix = "/billing";

        #endregion

        #region Constructors

        public BillingService(ILoggerFactoryAdapter loggerFactory, IMapper mapper, IRestClientService restClientService, ITaxEntityService taxEntityService)
        {
            this.logger = loggerFactory.GetLogger(GetType().Name);
            this.mapper = mapper;
            this.restClientService = restClientService;
            this.taxEntityService = taxEntityService;
        }

        #endregion

        #region Service Methods

        /// <summary>
        /// Creates an Invoice in Portal, adds the Portal 2 ID into Omnibase, and saves the change.
        /// </summary>
        /// <param name="invoice">The invoice to create.</param>
        /// <param name="pdfStream">The PDF for the associated invoice.</param>
        /// <returns></returns>
        public bool CreateInvoice(Invoice invoice, Stream pdfStream)
        {
            // The PDF stream must be a FileStream, since its file name is read by casting; any
            // other stream type fails the cast and the method returns false.
            try
            {
                // Create DTO object from the default invoice object used in Omnibase. This DTO object only contains the items necessary to create an invoice.
                CreateInvoiceDTO viewModel = this.mapper.Map<CreateInvoiceDTO>(invoice);
                
                // Send request to API endpoint to create invoice in Portal.
                IRestResponse createResponse = this.restClientService.SendRequestWithFileStreamAndAPIAuthorization(
                                                    $"{billingURLPrefix}/createinvoice",
                                                    Method.POST,
                                                    viewModel,
                                                    pdfStream,
                                                    ((FileStream)pdfStream).Name
                                                );

                // Validate response. Throw exception if fails.
                if (createResponse.StatusCode != HttpStatusCode.OK)
                    throw new Exception($"CreateInvoice request failed with status {createResponse.StatusCode}: {createResponse.StatusDescription}");

                // Gather Portal invoice ID from HTTP response.
                InvoiceDTO invoiceDTO = JsonConvert.DeserializeObject<InvoiceDTO>(createResponse.Content);
                
                // Set Portal invoice from Portal and save changes.
                invoice.Portal2ID = invoiceDTO.ID;
                // The portal ID is saved locally only after a 200 response, so a failed create
                // leaves Portal2ID unchanged and a later call will try again.
                invoice.Save();

                return true;
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to create invoice with ID = {invoice.InvoiceID} and for tax entity ID = {invoice.ContactObject.TaxEntityID}.", ex);
                return false;
            }
        }

        /// <summary>
        /// Updates an Invoice and its PDF in Portal.
        /// </summary>
        /// <param name="invoice">The invoice to update.</param>
        /// <param name="pdfStream">The PDF for the associated invoice.</param>
        /// <returns></returns>
        public bool UpdateInvoiceAndPDF(Invoice invoice, Stream pdfStream)
        {
            try
            {
                // Create DTO object from the default invoice object used in Omnibase. This DTO object only contains the items necessary to update an invoice.
                UpdateInvoiceDTO viewModel = this.mapper.Map<UpdateInvoiceDTO>(invoice);
                
                // Send request to API endpoint to update the invoice in Portal.
                IRestResponse updateResponse = this.restClientService.SendRequestWithFileStreamAndAPIAuthorization(
                                                    $"{billingURLPrefix}/updateinvoiceandpdf",
                                                    Method.PUT,
                                                    viewModel,
                                                    pdfStream,
                                                    ((FileStream)pdfStream).Name
                                                );

                // If the Invoice doesn't exist in Portal, then create the invoice.
                if (updateResponse.StatusCode == HttpStatusCode.NotFound)
                {
                    // The stream was already read by the failed update; it is rewound so the
                    // create request uploads the whole PDF instead of an empty remainder.
                    pdfStream.Seek(0, SeekOrigin.Begin);
                    return this.CreateInvoice(invoice, pdfStream);
                }
                else if (updateResponse.StatusCode != HttpStatusCode.OK &&
                    updateResponse.StatusCode != HttpStatusCode.NoContent)
                    throw new Exception($"UpdateInvoiceAndPDF request failed with status {updateResponse.StatusCode}: {updateResponse.StatusDescription}");

                // 200 and 204 both count as a successful update.
                return true;
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to update invoice and PDF for invoice with ID = {invoice.InvoiceID} and for tax entity ID = {invoice.ContactObject.TaxEntityID}.", ex);
                return false;
            }
        }

        /// <summary>
        /// Updates an Invoice in Portal.
        /// </summary>
        /// <param name="invoice">The invoice to update.</param>
        /// <returns></returns>
        public bool UpdateInvoice(Invoice invoice, Func<Stream> funcInvoicePDFStream)
        {
            // The PDF is only produced through the delegate when a 404 shows the invoice must be
            // created, so a plain update never opens the file.
            try
            {
                // Create DTO object from the default invoice object used in Omnibase. This DTO object only contains the items necessary to update an invoice.
                UpdateInvoiceDTO viewModel = this.mapper.Map<UpdateInvoiceDTO>(invoice);
                
                // Send request to API endpoint to update the invoice in Portal.
                IRestResponse updateResponse = this.restClientService.SendRequestWithAPIAuthorization(
                                                    $"{billingURLPrefix}/updateinvoice",
                                                    Method.PUT,
                                                    viewModel
                                                );
                
                // If the invoice doesn't exist in Portal, then create the invoice.
                if (updateResponse.StatusCode == HttpStatusCode.NotFound)
                {
                    using (Stream pdfStream = funcInvoicePDFStream.Invoke())
                        return this.CreateInvoice(invoice, pdfStream);
                }
                else if (updateResponse.StatusCode != HttpStatusCode.OK &&
                    updateResponse.StatusCode != HttpStatusCode.NoContent)
                    throw new Exception($"UpdateInvoice request failed with status {updateResponse.StatusCode}: {updateResponse.StatusDescription}");

                return true;
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to update invoice with ID = {invoice.InvoiceID} and for tax entity ID = {invoice.ContactObject.TaxEntityID}.", ex);
                return false;
            }
        }

        /// <summary>
        /// Deletes an Invoice in Portal.
        /// </summary>
        /// <param name="taxEntityID">The tax entity whose invoice will be deleted.</param>
        /// <param name="invoicePortalID">The invoice portal ID of the invoice set to be deleted.</param>
        /// <returns></returns>
        public bool DeleteInvoice(int taxEntityID, int invoicePortalID)
        {
            // A 404 counts as success, so deleting an invoice that is already gone returns true.
            try
            {
                // Create DTO object from the object used to delete invoice from Portal.
                DeleteInvoiceDTO viewModel = new DeleteInvoiceDTO
                {
                    TaxEntity_ID = taxEntityID,
                    InvoiceID = invoicePortalID
                };
                
                // Send request to API endpoint to delete the invoice in Portal.
                IRestResponse deleteResponse = this.restClientService.SendRequestWithAPIAuthorization(
                                                    $"{billingURLPrefix}/deleteinvoice",
                                                    Method.DELETE,
                                                    viewModel
                                                );

                // Validate response. Throw exception if fails.
                if (deleteResponse.StatusCode != HttpStatusCode.OK &&
                    deleteResponse.StatusCode != HttpStatusCode.NoContent &&
                    deleteResponse.StatusCode != HttpStatusCode.NotFound) // If invoice is already deleted, skip it!
                    throw new Exception($"DeleteInvoice request failed with status {deleteResponse.StatusCode}: {deleteResponse.StatusDescription}");

                return true;
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to delete invoice with ID = {invoicePortalID} and for tax entity ID = {taxEntityID}.", ex);
                return false;
            }
        }        

        /// <summary>
        /// Gets all payment applications from Portal.
        /// </summary>
        /// <returns></returns>
        public List<PortalPayment> GetNewPaymentApplications()
        {
            // Fetches every payment application and keeps only those whose ID is not yet recorded
            // locally, either as a payment invoice Portal2ID or among a payment's Portal2LinkIDs.
            try
            {
                // Send request to Portal.
                IRestResponse getAllPaymentApplicationsResponse = this.restClientService.SendRequestWithAPIAuthorization(
                                                                    $"{billingURLPrefix}/getallpaymentapplications",
                                                                    Method.GET,
                                                                    null
                                                                );

                if (getAllPaymentApplicationsResponse.StatusCode != HttpStatusCode.OK)
                    throw new Exception($"GetAllPaymentApplications request failed with status {getAllPaymentApplicationsResponse.StatusCode}: {getAllPaymentApplicationsResponse.StatusDescription}");

                IEnumerable<PaymentApplicationDTO> paymentApplicationDTOs = JsonConvert.DeserializeObject<IEnumerable<PaymentApplicationDTO>>(getAllPaymentApplicationsResponse.Content);
                var paymentApplications = paymentApplicationDTOs.ToList();

                // The true argument passed to both managers is kept as it is; the two ID lists
                // loaded here are the sets used for filtering below.
                using (PaymentInvoiceManager paymentInvoiceManager = new PaymentInvoiceManager(true))
                using (PaymentManager paymentManager = new PaymentManager(true))
                {
                    List<int> syncedOTPaymentApplicationIDs = paymentInvoiceManager.Select(x => x.Portal2ID).ToList();
                    int[] otPortal2LinkIDs = paymentManager.SelectMany(x => x.Portal2LinkIDs).ToArray();

                    // Each filter scans its list once per application, so the cost grows with the
                    // number of applications times the number of local records.
                    paymentApplications = paymentApplications.Where(x => !syncedOTPaymentApplicationIDs.Any(y => y == x.ID)).ToList();
                    paymentApplications = paymentApplications.Where(x => !otPortal2LinkIDs.Any(y => y == x.ID)).ToList();

                    List<PortalPayment> portalPayments = new List<PortalPayment>();
                    foreach (PaymentApplicationDTO paymentApplicationDTO in paymentApplications)
                    {
                        // A mapping failure skips only that application, so one bad record does
                        // not drop the rest of the batch.
                        try
                        {
                            portalPayments.Add(this.mapper.Map<PortalPayment>(paymentApplicationDTO));
                        }
                        catch (Exception ex)
                        {
                            logger.Debug($"Failed to map payment with portal 2 ID = {paymentApplicationDTO.ID} and with invoice portal 2 ID = {paymentApplicationDTO.InvoiceID}", ex);
                        }
                    }
                    return portalPayments;
                }
            }
            catch (Exception ex)
            {
                logger.Debug("Failed to get all payment applications.", ex);
                // Any request or parsing failure returns an empty list, which looks the same as
                // "no new payments".
                return new List<PortalPayment>();
            }
        }

        /// <summary>
        /// Gets all payment applications based on Omnibase invoices with Portal IDs.
        /// </summary>
        /// <returns></returns>
        public List<PortalPayment> GetNewPaymentApplicationsByInvoice(List<int> invoicePortalIDs)
        {
            // Same filtering as GetNewPaymentApplications, but only for applications on the given
            // portal invoice IDs, which are sent as the POST body.
            try
            {
                // Send request to Portal.
                IRestResponse getPaymentApplicationsResponse = this.restClientService.SendRequestWithAPIAuthorization(
                                                                    $"{billingURLPrefix}/getpaymentapplicationsbyinvoice",
                                                                    Method.POST,
                                                                    invoicePortalIDs
                                                                );

                if (getPaymentApplicationsResponse.StatusCode != HttpStatusCode.OK)
                    throw new Exception($"GetPaymentApplicationsByInvoice request failed with status {getPaymentApplicationsResponse.StatusCode}: {getPaymentApplicationsResponse.StatusDescription}");

                IEnumerable<PaymentApplicationDTO> paymentApplicationDTOs = JsonConvert.DeserializeObject<IEnumerable<PaymentApplicationDTO>>(getPaymentApplicationsResponse.Content);
                var paymentApplications = paymentApplicationDTOs.ToList();

                using (PaymentInvoiceManager paymentInvoiceManager = new PaymentInvoiceManager(true))
                using (PaymentManager paymentManager = new PaymentManager(true))
                {
                    List<int> syncedOTPaymentApplicationIDs = paymentInvoiceManager.Select(x => x.Portal2ID).ToList();
                    int[] otPortal2LinkIDs = paymentManager.SelectMany(x => x.Portal2LinkIDs).ToArray();

                    paymentApplications = paymentApplications.Where(x => !syncedOTPaymentApplicationIDs.Any(y => y == x.ID)).ToList();
                    paymentApplications = paymentApplications.Where(x => !otPortal2LinkIDs.Any(y => y == x.ID)).ToList();

                    List<PortalPayment> portalPayments = new List<PortalPayment>();
                    foreach (PaymentApplicationDTO paymentApplicationDTO in paymentApplications)
                    {
                        try
                        {
                            portalPayments.Add(this.mapper.Map<PortalPayment>(paymentApplicationDTO));
                        }
                        catch (Exception ex)
                        {
                            logger.Debug($"Failed to map payment with portal 2 ID = {paymentApplicationDTO.ID} and with invoice portal 2 ID = {paymentApplicationDTO.InvoiceID}", ex);
                        }
                    }
                    return portalPayments;
                }
            }
            catch (Exception ex)
            {
                logger.Debug("Failed to get payment applications by invoice.", ex);
                return new List<PortalPayment>();
            }
        }

        /// <summary>
        /// Uploads the payment in Portal. This processes the appropriate contact, invoice, and payment applications as relevant.
        /// </summary>
        /// <param name="payment">The payment to synchronize with the contact and invoices.</param>        
        /// <returns></returns>
        public bool UploadPayment(Payment payment, Func<Invoice, Stream> funcInvoicePDFStream, Action<Contact> funcRefreshContact, Action<Invoice> funcRefreshInvoice)
        {
            // For each invoice the payment applies to, the contact is synced first, then the
            // invoice, and then the payment application, because the application needs the
            // invoice's Portal2ID.
            try
            {
                // This manager is not disposed here, because its records are changed by the loop
                // and saved in it.
                PaymentInvoiceManager paymentInvoiceManager = new PaymentInvoiceManager(payment.PaymentID, PaymentInvoiceManager.IDType.PaymentID);
                foreach (PaymentInvoice paymentInvoice in paymentInvoiceManager)
                {
                    using (ContactManager contactManager = new ContactManager(payment.ContactID, ContactManager.ID_Type.ContactID, -1))
                    {
                        // The contact is reloaded and synced once per payment invoice, so a
                        // payment applied to three invoices updates the same contact three times.
                        Contact contact = contactManager.FirstOrDefault();
                        bool retVal = this.CheckContact(contact);
                        if (!retVal)
                            throw new Exception("Failed to sync contact.");
                        // The refresh callbacks let the caller reload entities whose portal IDs
                        // may have been set during the sync.
                        funcRefreshContact(contact);
                    }
                    using (InvoiceManager invoiceManager = new InvoiceManager(payment.ContactID, paymentInvoice.PIInvoiceID))
                    {
                        Invoice invoice = invoiceManager.FirstOrDefault();
                        bool retVal = this.CheckInvoice(payment, paymentInvoice, invoice, funcInvoicePDFStream);
                        if (!retVal)
                            throw new Exception("Failed to sync invoice.");
                        funcRefreshInvoice(invoice);
                        // invoice.Portal2ID is read after CheckInvoice, because a newly created
                        // invoice only receives its ID during that call.
                        retVal = this.UploadPaymentApplication(paymentInvoice, invoice.Portal2ID);
                        if (!retVal)
                            throw new Exception("Failed to update or create payment application.");
                        // Each application's Portal2ID is saved as soon as it succeeds, so a later
                        // failure does not lose IDs from applications already created in this call.
                        paymentInvoiceManager.Save();
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to upload payment with ID = {payment.PaymentID}.", ex);
                return false;
            }
        }

        /// <summary>
        /// Creates or updates a payment application in Portal with the payment to synchronize with an invoice. This method also records the Portal 2 payment ID in the objected passed in.
        /// </summary>
        /// <param name="paymentInvoice">The payment invoice payment to synchronize with an invoice.</param>
        /// <param name="invoicePortalID">The Portal 2 ID for the invoice.</param>
        /// <returns></returns>
        public bool UploadPaymentApplication(PaymentInvoice paymentInvoice, int invoicePortalID)
        {
            // An existing Portal2ID means update; otherwise a create needs a positive invoice
            // portal ID. With neither, retVal stays false and the method fails.
            try
            {
                bool retVal = false;
                if (paymentInvoice.Portal2ID > 0)
                    retVal = this.UpdatePaymentApplication(paymentInvoice, invoicePortalID);
                else if (invoicePortalID > 0)
                {
                    retVal = this.CreatePaymentApplication(paymentInvoice, invoicePortalID);
                }

                if (!retVal)
                    throw new Exception("Failed to update or create payment application.");

                return retVal;
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to update or create payment application with ID = {paymentInvoice.PaymentInvoiceID} and for invoice with portal ID = {invoicePortalID}.", ex);
                return false;
            }
        }

        /// <summary>
        /// Creates a payment application in Portal with the payment to synchronize with an invoice. This method also records the Portal 2 payment ID in the objected passed in.
        /// </summary>
        /// <param name="paymentInvoice">The payment invoice payment to synchronize with an invoice.</param>
        /// <param name="invoicePortalID">The Portal 2 ID for the invoice.</param>
        /// <returns></returns>
        private bool CreatePaymentApplication(PaymentInvoice paymentInvoice, int invoicePortalID)
        {
            try
            {
                // Create DTO object from the default payment invoice object used in Omnibase.
                CreatePaymentApplicationDTO viewModel = this.mapper.Map<CreatePaymentApplicationDTO>(paymentInvoice);
                // The invoice portal ID is assigned after mapping, so it overrides any value from
                // the local record.
                viewModel.InvoiceID = invoicePortalID;

                // Send request to API endpoint to create the payment application in Portal.
                IRestResponse createResponse = this.restClientService.SendRequestWithAPIAuthorization(
                                                    $"{billingURLPrefix}/createpaymentapplication",
                                                    Method.POST,
                                                    viewModel
                                                );

                // Validate response. Throw exception if fails.
                if (createResponse.StatusCode != HttpStatusCode.OK)
                    throw new Exception($"CreatePaymentApplication request failed with status {createResponse.StatusCode}: {createResponse.StatusDescription}");

                // Gather Portal payment application ID from HTTP response.
                PaymentApplicationDTO paymentAppDTO = JsonConvert.DeserializeObject<PaymentApplicationDTO>(createResponse.Content);

                // Set Portal ID.
                paymentInvoice.Portal2ID = paymentAppDTO.ID;
                return true;
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to create payment application with ID = {paymentInvoice.PaymentInvoiceID} and for invoice with portal ID = {invoicePortalID}.", ex);
                return false;
            }
        }

        /// <summary>
        /// Updates a payment application in Portal with the payment to synchronize with an invoice.
        /// </summary>
        /// <param name="paymentInvoice">The payment invoice payment to synchronize with an invoice.</param>
        /// <param name="invoicePortalID">The Portal 2 ID for the invoice.</param>
        /// <returns></returns>
        private bool UpdatePaymentApplication(PaymentInvoice paymentInvoice, int invoicePortalID)
        {
            try
            {
                // Create DTO object from the default payment invoice object used in Omnibase.
                UpdatePaymentApplicationDTO viewModel = this.mapper.Map<UpdatePaymentApplicationDTO>(paymentInvoice);
                viewModel.InvoiceID = invoicePortalID;

                // Send request to API endpoint to update the payment application in Portal.
                IRestResponse updateResponse = this.restClientService.SendRequestWithAPIAuthorization(
                                                    $"{billingURLPrefix}/updatepaymentapplication",
                                                    Method.PUT,
                                                    viewModel
                                                );

                // If the payment application doesn't exist in Portal, then create the payment application.
                if (updateResponse.StatusCode == HttpStatusCode.NotFound)
                    return this.CreatePaymentApplication(paymentInvoice, invoicePortalID);
                else if (updateResponse.StatusCode != HttpStatusCode.OK &&
                    updateResponse.StatusCode != HttpStatusCode.NoContent)
                    throw new Exception($"UpdatePaymentApplication request failed with status {updateResponse.StatusCode}: {updateResponse.StatusDescription}");

                return true;
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to update payment application with ID = {paymentInvoice.PaymentInvoiceID} and for invoice with portal ID = {invoicePortalID}.", ex);
                return false;
            }
        }

        /// <summary>
        /// Deletes a payment application in Portal.
        /// </summary>
        /// <param name="paymentApplicationPortalID">The portal 2 ID of the payment application to delete.</param>
        /// <param name="invoicePortalID">The portal 2 ID of the invoice related to the payment application.</param>
        /// <returns></returns>
        public bool DeletePaymentApplication(int paymentApplicationPortalID, int invoicePortalID)
        {
            try
            {
                // Create DTO object from the object used to delete payment application from Portal.
                DeletePaymentApplicationDTO viewModel = new DeletePaymentApplicationDTO
                {
                    PaymentID = paymentApplicationPortalID,
                    InvoiceID = invoicePortalID
                };

                // Send request to API endpoint to delete the payment application in Portal.
                IRestResponse deleteResponse = this.restClientService.SendRequestWithAPIAuthorization(
                                                    $"{billingURLPrefix}/deletepaymentapplication",
                                                    Method.DELETE,
                                                    viewModel
                                                );

                // Validate response. Throw exception if fails.
                if (deleteResponse.StatusCode != HttpStatusCode.OK &&
                    deleteResponse.StatusCode != HttpStatusCode.NoContent &&
                    deleteResponse.StatusCode != HttpStatusCode.NotFound) // If payment application is already deleted, skip it!
                    throw new Exception($"DeletePaymentApplication request failed with status {deleteResponse.StatusCode}: {deleteResponse.StatusDescription}");

                // A 404 is treated as already deleted and returns true.
                return true;
            }
            catch (Exception ex)
            {
                logger.Debug($"Failed to delete payment application with portal ID = {paymentApplicationPortalID} and for invoice with portal ID = {invoicePortalID}.", ex);
                return false;
            }
        }

        /// <summary>
        /// Checks if the contact needs to be added or updated in Portal.
        /// </summary>
        /// <param name="contact">Contact to update or create in Portal.</param>
        /// <returns></returns>
        private bool CheckContact(Contact contact)
        {
            bool retVal = false;
            // A nonzero TaxEntityID means the contact is already in the portal. The result of
            // Update is not used, so this branch always reports success.
            if (contact.TaxEntityID != 0)
            {
                this.taxEntityService.Update(contact);
                retVal = true;
            }
            else
            {
                retVal = this.taxEntityService.Create(contact);
            }
            return retVal;
        }

        /// <summary>
        /// Checks if the invoice needs to be added or updated in Portal.
        /// </summary>
        /// <param name="payment">Payment that determines invoice will be created or updated in Portal.</param>
        /// <param name="paymentInvoice">Payment/Invoice table that determines invoice will be created or updated in Portal.</param>
        /// <param name="invoice">Invoice to update or create in Portal.</param>
        /// <returns></returns>
        private bool CheckInvoice(Payment payment, PaymentInvoice paymentInvoice, Invoice invoice, Func<Invoice, Stream> funcInvoicePDFStream)
        {
            bool retVal = false;
            // The result of UpdateInvoice is ignored, so an existing invoice always reports
            // success even when its update fails.
            if (invoice.Portal2ID != 0)
            {
                // This wrapper keeps the PDF from being opened until UpdateInvoice needs it for a
                // create after a 404.
                Func<Stream> getPDFStream = () => (funcInvoicePDFStream(invoice));
                this.UpdateInvoice(invoice, getPDFStream);
                retVal = true;
            }
            else
            {
                using (Stream pdfStream = funcInvoicePDFStream(invoice))
                    retVal = this.CreateInvoice(invoice, pdfStream);
            }
            return retVal;
        }
        #endregion
    }
}
