/*
 * Records a Pay Now payment for an invoice. A repository is made from the factory for this one
 * call, and the invoice service loads the invoice through it. Invoices with no token, or already
 * marked paid, are rejected. The pay-now lookup then decides whether status and history are
 * written back through the same repository.
 */
using OTAPI.Module.Services.Invoice;
using OTAPI.Module.Services.Payment;
using AlneBex.DAL.Repositories;
using System;
using System.Linq;
using AlneBex.ServiceModel.Relay.Models.OTAPIModels.Payment;

namespace OTAPI.Module.Services.Note
{
    public class PaymentService : IPaymentService
    {
        /// <summary>
        /// Called once per request, so each call gets its own repository, which is disposed when
        /// the call's using block ends.
        /// </summary>
        private readonly Func<IInvoiceRepository> _invoiceRepositoryFactory;

        private readonly IInvoiceService _invoiceService;

        public PaymentService(Func<IInvoiceRepository> invoiceRepositoryFactory, IInvoiceService invoiceService)
        {
            _invoiceRepositoryFactory = invoiceRepositoryFactory;
            _invoiceService = invoiceService;
        }

        /// <summary>
        /// Creates a new Pay Now payment.
        /// </summary>
        /// <param name="paymentPayNow">Pay now object containing request data.</param>
        /// <exception cref="Exception">Throws exception when pay now creation is unsuccessful.</exception>
        public void CreatePayNowPayment(PaymentPayNowModel paymentPayNow)
        {
            using (var invoiceRepository = _invoiceRepositoryFactory())
            {
                var invoice = _invoiceService.GetInvoiceFromRepository(invoiceRepository, paymentPayNow.InvoiceId);

                if (string.IsNullOrEmpty(invoice.PayNowToken))
                    throw new Exception("Invoice does not have a Pay Now token");

                if (invoice.PayNowIsPaid)
                    throw new Exception("Pay Now token already marked as paid");

                var payNow = new LinqLayer.APXPayNow();

                // If the token is not reported as paid, the method returns without writing
                // anything and without an error.
                if (payNow.OldIsPaid(invoice.PayNowToken))
                {
                    var paymentStatus = payNow.OldGetPaymentStatus(invoice.PayNowToken);
                    var paymentHistory = payNow.OldGetPaymentHistory(invoice.PayNowToken);
                    // FirstOrDefault yields null when the status has no items, and that null is
                    // passed on unchanged.
                    invoiceRepository.OldPayNowCreatePayment(invoice,paymentStatus.Item.FirstOrDefault(),paymentHistory);
                }
            }
        }
    }
}
