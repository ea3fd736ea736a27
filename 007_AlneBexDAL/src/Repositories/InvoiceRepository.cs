/*
 * Gives access to invoices loaded from tblInvoice query expressions through one InvoiceManager. It
 * adds two operations that create payments for an invoice from pay-now data. Get, Save(item) and
 * both payment methods forward to the manager, which is made once by the factory and disposed with
 * the repository.
 */
using LinqLayer;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;

namespace AlneBex.DAL.Repositories
{
    public class InvoiceRepository : IInvoiceRepository
    {
        private InvoiceManager _invoiceManager = null;
        private InvoiceManager InvoiceManager => _invoiceManager;
        public InvoiceRepository(Func<InvoiceManager> invoiceManagerFactory)
        {
            _invoiceManager = invoiceManagerFactory();
        }

        public Invoice Create()
        {
            throw new NotImplementedException();
        }

        public void Delete(Invoice item)
        {
            throw new NotImplementedException();
        }

        public IList<Invoice> Get(Expression<Func<PelriNorDataContext, IQueryable<tblInvoice>>> query, Func<IQueryable<tblInvoice>, IQueryable<tblInvoice>> applyAfterCompilation, Optimizations.IOptimizationProfile optimization)
        {
            // A null optimization profile reaches the manager as null options.
            return InvoiceManager.LoadQuery(query, applyAfterCompilation, optimization?.Options);
        }

        public void Save(Invoice item)
        {
            InvoiceManager.Save(item);
        }

        /// <summary>
        /// Returns the manager's pair of IDs as a named tuple, invoicePaymentID first and then
        /// paymentID, built from the current pay-now status response and the contact ID.
        /// </summary>
        public (int invoicePaymentID, int paymentID) PayNowCreatePayment(Invoice item, APXPayNowStatusResponse payNowStatus, int contactID)
        {
            return InvoiceManager.PayNowCreatePayment(item, payNowStatus, contactID);
        }

        /// <summary>
        /// Takes the older response shapes, a payment item plus its pay-now history, in place of a
        /// status response and contact ID; the result tuple keeps the same order.
        /// </summary>
        public (int invoicePaymentID, int paymentID) OldPayNowCreatePayment(Invoice item, OldPaymentStatusItemResponse payNowPayment, OldAPXPayNowHistoryResponse payNowHistory)
        {
            return InvoiceManager.OldPayNowCreatePayment(item, payNowPayment, payNowHistory);
        }

        public void Save()
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// Dispose leaves the field null, so the repository must not be used afterwards.
        /// </summary>
        public void Dispose()
        {
            _invoiceManager.Dispose();
            _invoiceManager = null;
        }

    }
}
