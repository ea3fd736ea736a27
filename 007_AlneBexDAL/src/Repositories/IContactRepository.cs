using LinqLayer;

namespace AlneBex.DAL.Repositories
{
	/// <summary>
	/// Contacts stored as tblContact rows.
	/// </summary>
	public interface IContactRepository : IRepository<Contact, tblContact>
	{
	}
}
