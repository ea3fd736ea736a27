using System;
using System.Collections.Generic;
using System.IO;
using LinqLayer;
using static LinqLayer.PortalPaymentUtility;

namespace Portal2.Services
{
    public interface IBillingService
    {
        bool CreateInvoice(Invoice invoice, Stream pdfStream);
        bool UpdateInvoiceAndPDF(Invoice invoice, Stream pdfStream);
        bool UpdateInvoice(Invoice invoice, Func<Stream> funcInvoicePDFStream);
        bool DeleteInvoice(int taxEntityID, int invoicePortalID);
        List<PortalPayment> GetNewPaymentApplications();
        List<PortalPayment> GetNewPaymentApplicationsByInvoice(List<int> invoicePortalIDs);
        bool UploadPayment(Payment payment, Func<Invoice, Stream> funcInvoicePDFStream, Action<Contact> funcRefreshContact, Action<Invoice> funcRefreshInvoice);
        bool UploadPaymentApplication(PaymentInvoice paymentInvoice, int invoicePortalID);
        bool DeletePaymentApplication(int paymentApplicationPortalID, int invoicePortalID);
    }
}
