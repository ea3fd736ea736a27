using LinqLayer;
using AlneBex.DAL.Optimizations;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;

namespace AlneBex.DAL.Repositories
{
    /// <summary>
    /// Appointments from tblSchedules and their repeat records from tblScheduleRepeats, through
    /// ScheduleManager.
    /// </summary>
    public class ScheduleRepository : IScheduleRepository
    {
        private ScheduleManager scheduleManager = null;
        private ScheduleManager ScheduleManager => scheduleManager;

        public ScheduleRepository(Func<ScheduleManager> scheduleManagerFactory)
        {
            scheduleManager = scheduleManagerFactory();
        }

        public Schedule Create()
        {
            return ScheduleManager.AddNew();
        }

        public void Delete(Schedule item)
        {
            ScheduleManager.Delete(item);
        }

        public IList<Schedule> Get(Expression<Func<PelriNorDataContext, IQueryable<tblSchedule>>> query, Func<IQueryable<tblSchedule>, IQueryable<tblSchedule>> applyAfterCompilation = null, IOptimizationProfile optimization = null)
        {
            return ScheduleManager.LoadQuery(query, applyAfterCompilation, optimization?.Options);
        }

        public void Save(Schedule item)
        {
            ScheduleManager.Save(item);
        }

        public void Save()
        {
            ScheduleManager.Save();
        }

        /// <summary>
        /// The blank record is inserted at once, so it comes back with its repeat ID.
        /// </summary>
        public tblScheduleRepeat CreateRepeatingRecord()
        {
            return ScheduleManager.CreateBlankRepeatingRecord();
        }

        public void DeleteRepeatingRecords(int repeatID)
        {
            ScheduleManager.DeleteRepeatingGroup(repeatID);
        }

        public void SaveRepeatRecord(tblScheduleRepeat repeatItem)
        {
            ScheduleManager.UpdateRepeatRecord(repeatItem);
        }

        public void Dispose()
        {
            scheduleManager.Dispose();
            scheduleManager = null;
        }
    }
}
