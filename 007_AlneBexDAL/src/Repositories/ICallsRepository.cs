using LinqLayer;

namespace AlneBex.DAL.Repositories
{
	/// <summary>
	/// Calls stored as tblCall rows.
	/// </summary>
	public interface ICallsRepository : IRepository<Calls, tblCall>
	{
	}
}
