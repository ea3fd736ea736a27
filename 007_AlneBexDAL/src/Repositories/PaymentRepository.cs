/*
 * Exposes Payment objects loaded from tblPayment query expressions through one PaymentManager from
 * the factory. Create, Get and both Save overloads forward to it. Get's transform and profile are
 * optional and default to null, and the manager is disposed with the repository.
 */
using LinqLayer;
using AlneBex.DAL.Optimizations;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;

namespace AlneBex.DAL.Repositories {
    public class PaymentRepository : IPaymentRepository {
        private PaymentManager _paymentManager = null;
        private PaymentManager PaymentManager => _paymentManager;

        public PaymentRepository(Func<PaymentManager> paymentManagerFactory) {
            _paymentManager = paymentManagerFactory();
        }

        public Payment Create() {
            return PaymentManager.AddNew();
        }

        /// <summary>
        /// Dispose leaves the field null, so no member may be called afterwards.
        /// </summary>
        public void Dispose() {
            _paymentManager.Dispose();
            _paymentManager = null;
        }

        public void Delete(Payment item) {
            throw new NotImplementedException();
        }

        public IList<Payment> Get(Expression<Func<PelriNorDataContext, IQueryable<tblPayment>>> query, Func<IQueryable<tblPayment>, IQueryable<tblPayment>> applyAfterCompilation = null, IOptimizationProfile optimization = null) {
            // The query can be passed alone; a null profile becomes null options for the manager.
            return PaymentManager.LoadQuery(query, applyAfterCompilation, optimization?.Options);
        }

        public void Save(Payment item) {
            PaymentManager.Save(item);
        }

        public void Save() {
            PaymentManager.Save();
        }
    }
}
