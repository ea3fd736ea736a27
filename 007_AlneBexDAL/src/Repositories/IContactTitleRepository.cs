using LinqLayer;

namespace AlneBex.DAL.Repositories
{
	/// <summary>
	/// Contact titles from valTblTitle.
	/// </summary>
	public interface IContactTitleRepository : IRepository<ContactTitle, valTblTitle>
	{
	}
}
