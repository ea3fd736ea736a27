using LinqLayer;

namespace AlneBex.DAL.Repositories
{
	/// <summary>
	/// Recurring online payment schedules from tblAPXRecurringPaymentSchedule.
	/// </summary>
	public interface IAPXRecurringPaymentScheduleRepository : IRepository<APXRecurringPaymentSchedule, tblAPXRecurringPaymentSchedule>
	{
	}
}
