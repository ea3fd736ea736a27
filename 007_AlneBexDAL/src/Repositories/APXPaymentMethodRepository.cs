/*
 * Exposes APXPaymentInfo objects through one APXPaymentInfoManager obtained from the injected
 * factory, and every member forwards straight to that manager. Creation, deletion, querying and
 * saving therefore behave exactly as the manager defines them, and the repository disposes the
 * manager when it is disposed.
 */
using LinqLayer;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;

namespace AlneBex.DAL.Repositories
{
    public class APXPaymentMethodRepository : IAPXPaymentMethodRepository
    {
        private LinqLayer.APXPaymentInfoManager apxPaymentInfoManager = null;
        private APXPaymentInfoManager APXPaymentInfoManager => apxPaymentInfoManager;
        /// <summary>
        /// The factory is invoked once here, and the manager it returns serves every later call on
        /// this repository.
        /// </summary>
        public APXPaymentMethodRepository(Func<APXPaymentInfoManager> apxPaymentInfoManagerFactory)
        {
            apxPaymentInfoManager = apxPaymentInfoManagerFactory();
        }
        public APXPaymentInfo Create()
        {
            return APXPaymentInfoManager.AddNew();
        }
        public void Delete(APXPaymentInfo item)
        {
            APXPaymentInfoManager.Delete(item);
        }
        public IList<APXPaymentInfo> Get(Expression<Func<PelriNorDataContext, IQueryable<tblAPXPayment>>> query, Func<IQueryable<tblAPXPayment>, IQueryable<tblAPXPayment>> applyAfterCompilation, Optimizations.IOptimizationProfile optimization)
        {
            // A null optimization profile reaches the manager as null options through the
            // conditional access instead of throwing.
            return APXPaymentInfoManager.LoadQuery(query, applyAfterCompilation, optimization?.Options);
        }

        public void Save(APXPaymentInfo item)
        {
            APXPaymentInfoManager.Save(item);
        }

        public void Save()
        {
            APXPaymentInfoManager.Save();
        }

        /// <summary>
        /// The field is nulled after disposal, so calling any member afterwards, including a second
        /// Dispose, dereferences null and throws NullReferenceException.
        /// </summary>
        public void Dispose()
        {
            apxPaymentInfoManager.Dispose();
            apxPaymentInfoManager = null;
        }
    }
}
