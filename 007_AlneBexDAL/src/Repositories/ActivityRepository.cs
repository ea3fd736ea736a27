/*
 * Adapts ActivityManager to the activity repository interface, loading Activity objects from
 * tblCurrentEvent query expressions. Create, Delete and both Save overloads forward unchanged to
 * the manager. The manager comes from the factory once, at construction, and is disposed by this
 * repository.
 */
using System;
using System.Collections.Generic;
using AlneBex.DAL.Optimizations;
using System.Linq;
using System.Linq.Expressions;
using LinqLayer;

namespace AlneBex.DAL.Repositories {
    public class ActivityRepository : IActivityRepository {

        private ActivityManager activityManager;
        private ActivityManager ActivityManager => activityManager;

        public ActivityRepository(Func<ActivityManager> activityManagerFactory) {
            activityManager = activityManagerFactory();
        }

        public Activity Create() {
            return ActivityManager.AddNew();
        }

        public void Delete(Activity item) {
            ActivityManager.Delete(item);
        }

        public IList<Activity> Get(Expression<Func<PelriNorDataContext, IQueryable<tblCurrentEvent>>> query, Func<IQueryable<tblCurrentEvent>, IQueryable<tblCurrentEvent>> applyAfterCompile, IOptimizationProfile optimization) {
            // A null profile is turned into null options rather than causing an exception.
            return ActivityManager.LoadQuery(query, applyAfterCompile, optimization?.Options);
        }

        public void Save(Activity item) {
            ActivityManager.Save(item);
        }

        public void Save() {
            ActivityManager.Save();
        }

        /// <summary>
        /// After disposal the field is null, so the repository must not be used or disposed again.
        /// </summary>
        public void Dispose() {
            activityManager.Dispose();
            activityManager = null;
        }
    }
}
