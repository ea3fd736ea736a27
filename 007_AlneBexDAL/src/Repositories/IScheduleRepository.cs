/*
 * Extends the generic repository for Schedule over tblSchedule with creating, saving and deleting
 * by repeatID tblScheduleRepeat records.
 */
using System.Linq.Expressions;

using LinqLayer;
using AlneBex.DAL.Optimizations;

namespace AlneBex.DAL.Repositories
{
	public interface IScheduleRepository : IRepository<Schedule, LinqLayer.tblSchedule>
	{
		LinqLayer.tblScheduleRepeat CreateRepeatingRecord();
		void DeleteRepeatingRecords(int repeatID);
		void SaveRepeatRecord(LinqLayer.tblScheduleRepeat repeatItem);			
	}
}
