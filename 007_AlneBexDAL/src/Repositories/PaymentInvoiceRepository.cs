/*
 * Works with PaymentInvoice objects, loaded from tblPaymentInvoice query expressions, through a
 * PaymentInvoiceManager made once by the factory. Create uses the manager's AddNew, Get uses its
 * LoadQuery, and the two Save overloads use its Save. The repository disposes the manager when it
 * is disposed.
 */
using LinqLayer;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;

namespace AlneBex.DAL.Repositories
{
    public class PaymentInvoiceRepository : IPaymentInvoiceRepository
    {
        private PaymentInvoiceManager _paymentInvoiceManager = null;
        private PaymentInvoiceManager PaymentInvoiceManager => _paymentInvoiceManager;
        public PaymentInvoiceRepository(Func<PaymentInvoiceManager> paymentInvoiceManagerFactory)
        {
            _paymentInvoiceManager = paymentInvoiceManagerFactory();
        }
        public PaymentInvoice Create()
        {
            // AddNew hands back the new object, and this method makes no save call, so persisting
            // it is a separate Save.
            return PaymentInvoiceManager.AddNew();
        }

        /// <summary>
        /// The field is null after this runs, so any later call, including another Dispose, throws
        /// NullReferenceException.
        /// </summary>
        public void Dispose()
        {
            _paymentInvoiceManager.Dispose();
            _paymentInvoiceManager = null;
        }

        public void Delete(PaymentInvoice item)
        {
            throw new NotImplementedException();
        }

        public IList<PaymentInvoice> Get(Expression<Func<PelriNorDataContext, IQueryable<tblPaymentInvoice>>> query, Func<IQueryable<tblPaymentInvoice>, IQueryable<tblPaymentInvoice>> applyAfterCompilation, Optimizations.IOptimizationProfile optimization)
        {
            // A null optimization profile reaches LoadQuery as null options.
            return PaymentInvoiceManager.LoadQuery(query, applyAfterCompilation, optimization?.Options);
        }

        public void Save(PaymentInvoice item)
        {
            PaymentInvoiceManager.Save(item);
        }

        public void Save()
        {
            PaymentInvoiceManager.Save();
        }
    }
}
