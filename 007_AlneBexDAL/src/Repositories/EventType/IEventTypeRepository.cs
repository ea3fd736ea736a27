using LinqLayer;

namespace AlneBex.DAL.Repositories.EventType
{
	/// <summary>
	/// Event types from valTblScheduleColor.
	/// </summary>
	public interface IEventTypeRepository : IRepository<LinqLayer.EventType, valTblScheduleColor>
	{
	}
}
