/*
 * Forwards create, delete, query and save operations for Calls to one CallsManager, loading Calls
 * from tblCall query expressions. The manager is made once by the injected factory and disposed by
 * this repository.
 */
using System;
using System.Collections.Generic;
using AlneBex.DAL.Optimizations;
using System.Linq;
using System.Linq.Expressions;
using LinqLayer;

namespace AlneBex.DAL.Repositories {
    public class CallsRepository : ICallsRepository {

        private CallsManager callsManager;
        private CallsManager CallsManager => callsManager;

        public CallsRepository(Func<CallsManager> callsManagerFactory) {
            callsManager = callsManagerFactory();
        }

        public Calls Create() {
            return CallsManager.AddNew();
        }

        public void Delete(Calls item) {
            CallsManager.Delete(item);
        }

        public IList<Calls> Get(Expression<Func<PelriNorDataContext, IQueryable<tblCall>>> query, Func<IQueryable<tblCall>, IQueryable<tblCall>> applyAfterCompilation, IOptimizationProfile optimization) {
            // A null optimization profile reaches LoadQuery as null options.
            return CallsManager.LoadQuery(query, applyAfterCompilation, optimization?.Options);
        }

        public void Save(Calls item) {
            CallsManager.Save(item);
        }

        public void Save() {
            CallsManager.Save();
        }

        /// <summary>
        /// The field is null after this runs, so any later call, including another Dispose, throws
        /// NullReferenceException.
        /// </summary>
        public void Dispose() {
            callsManager.Dispose();
            callsManager = null;
        }
    }
}
