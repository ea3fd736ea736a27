/*
 * Manages retainer requests, loaded from tblRetainerRequest query expressions, through one
 * RetainerRequestManager obtained from the factory. Create, Delete, Get and both Save overloads
 * forward to it. RetainerRequestCreatePayment turns pay-now status data for a contact into a
 * payment through the same manager. The repository disposes the manager when it is disposed.
 */
using LinqLayer;
using AlneBex.DAL.Optimizations;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;

namespace AlneBex.DAL.Repositories
{
    public class RetainerRequestRepository : IRetainerRequestRepository
    {
        private RetainerRequestManager retainerRequestManager = null;
        private RetainerRequestManager RetainerRequestManager => retainerRequestManager;
        public RetainerRequestRepository(Func<RetainerRequestManager> retainerRequestManagerFactory)
        {
            retainerRequestManager = retainerRequestManagerFactory();
        }
        public RetainerRequest Create()
        {
            return RetainerRequestManager.AddNew();
        }
        public void Delete(RetainerRequest item)
        {
            RetainerRequestManager.Delete(item);
        }
        public IList<RetainerRequest> Get(Expression<Func<PelriNorDataContext, IQueryable<tblRetainerRequest>>> query, Func<IQueryable<tblRetainerRequest>, IQueryable<tblRetainerRequest>> applyAfterCompilation, IOptimizationProfile optimization)
        {
            // A null optimization profile reaches the manager as null options.
            return RetainerRequestManager.LoadQuery(query, applyAfterCompilation, optimization?.Options);
        }

        public void Save(RetainerRequest item)
        {
            RetainerRequestManager.Save(item);
        }

        public void Save()
        {
            RetainerRequestManager.Save();
        }

        /// <summary>
        /// The field is null after this runs, so the repository must not be used or disposed again.
        /// </summary>
        public void Dispose()
        {
            retainerRequestManager.Dispose();
            retainerRequestManager = null;
        }

        /// <summary>
        /// Returns the single int produced by the manager's RetainerRequestCreatePayment, unlike
        /// the two-ID tuple returned by the invoice payment methods.
        /// </summary>
        public int RetainerRequestCreatePayment(APXPayNowStatusResponse payNowStatus, int contactID)
        {
            return RetainerRequestManager.RetainerRequestCreatePayment(payNowStatus, contactID);
        }

    }
}
