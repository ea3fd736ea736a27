using LinqLayer;

namespace AlneBex.DAL.Repositories
{
	/// <summary>
	/// Activities stored as tblCurrentEvent rows.
	/// </summary>
	public interface IActivityRepository : IRepository<Activity, tblCurrentEvent>
	{
	}
}
