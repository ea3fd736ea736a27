using LinqLayer;

namespace AlneBex.DAL.Repositories
{
	/// <summary>
	/// Contact types from valTblContactType.
	/// </summary>
	public interface IContactTypeRepository : IRepository<ContactType, valTblContactType>
	{
	}
}
