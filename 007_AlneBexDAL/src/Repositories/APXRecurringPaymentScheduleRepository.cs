/*
 * Gives read and save access to APXRecurringPaymentSchedule records by forwarding Get and both
 * Save overloads to a single APXRecurringPaymentScheduleManager built by the injected factory. Get
 * defaults both its post-compilation transform and its optimization profile to null, so a caller
 * may pass only the query expression. The repository disposes the manager in Dispose, and no
 * member may be called after that.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using LinqLayer;
using AlneBex.DAL.Optimizations;

namespace AlneBex.DAL.Repositories
{
    public class APXRecurringPaymentScheduleRepository : IAPXRecurringPaymentScheduleRepository
    {
        private LinqLayer.APXRecurringPaymentScheduleManager apxRecurringPaymentScheduleManager = null;
        private APXRecurringPaymentScheduleManager APXRecurringPaymentScheduleManager => apxRecurringPaymentScheduleManager;

        /// <summary>
        /// The factory runs once per repository, so every call on this instance shares the same
        /// manager.
        /// </summary>
        public APXRecurringPaymentScheduleRepository(Func<LinqLayer.APXRecurringPaymentScheduleManager> apxRecurringPaymentScheduleManagerFactory)
        {
            apxRecurringPaymentScheduleManager = apxRecurringPaymentScheduleManagerFactory();
        }
        public APXRecurringPaymentSchedule Create()
        {
            throw new NotImplementedException();
        }

        public void Delete(APXRecurringPaymentSchedule item)
        {
            throw new NotImplementedException();
        }

        public IList<APXRecurringPaymentSchedule> Get(Expression<Func<PelriNorDataContext, IQueryable<tblAPXRecurringPaymentSchedule>>> query, Func<IQueryable<tblAPXRecurringPaymentSchedule>, IQueryable<tblAPXRecurringPaymentSchedule>> applyAfterCompilation = null, IOptimizationProfile optimization = null)
        {
            // The query expression is passed uncompiled, and applyAfterCompilation is passed
            // separately alongside it; a missing profile becomes null options.
            return APXRecurringPaymentScheduleManager.LoadQuery(query, applyAfterCompilation, optimization?.Options);
        }

        public void Save(APXRecurringPaymentSchedule item)
        {
            APXRecurringPaymentScheduleManager.Save(item);
        }

        public void Save()
        {
            APXRecurringPaymentScheduleManager.Save();
        }

        /// <summary>
        /// Dispose leaves the field null, so the repository must not be used or disposed again
        /// afterwards.
        /// </summary>
        public void Dispose()
        {
            apxRecurringPaymentScheduleManager.Dispose();
            apxRecurringPaymentScheduleManager = null;
        }
    }
}
