/*
 * Loads CustomReports from ReportsCustom query expressions and saves them through a
 * CustomReportsManager obtained once from the factory. Get runs under a per-instance lock, so
 * concurrent queries on one repository reach the manager one at a time. The save paths take no
 * lock, and the manager is disposed with the repository.
 */
using LinqLayer;
using AlneBex.DAL.Optimizations;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;

namespace AlneBex.DAL.Repositories 
{
    public class CustomReportsRepository : ICustomReportsRepository {
        private CustomReportsManager customReportsManager = null;
        private CustomReportsManager CustomReportsManager => customReportsManager;
        /// <summary>
        /// The lock object belongs to this instance, so it serializes calls on this repository
        /// only, not across separate repositories.
        /// </summary>
        private object reportLock = new object();

        public CustomReportsRepository(Func<CustomReportsManager> customReportsManagerFactory) {
            customReportsManager = customReportsManagerFactory();
        }

        public CustomReports Create() {
            throw new NotImplementedException();
        }

        public void Delete(CustomReports item) {
            throw new NotImplementedException();
        }

        public void Dispose() {
            customReportsManager.Dispose();
            customReportsManager = null;
        }

        public IList<CustomReports> Get(Expression<Func<PelriNorDataContext, IQueryable<ReportsCustom>>> query, Func<IQueryable<ReportsCustom>, IQueryable<ReportsCustom>> applyAfterCompile, IOptimizationProfile optimization) {
            // The lock is held until LoadQuery returns its list, so concurrent Get calls on this
            // instance wait for each other.
            lock (reportLock) {
                return CustomReportsManager.LoadQuery(query, applyAfterCompile, optimization?.Options);
            }
        }

        /// <summary>
        /// Save runs without reportLock, so it can overlap with a Get running on another thread.
        /// </summary>
        public void Save(CustomReports item) {
            CustomReportsManager.Save(item);
        }

        public void Save() {
            CustomReportsManager.Save();
        }
    }
}
