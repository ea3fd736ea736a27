using LinqLayer;

namespace AlneBex.DAL.Repositories
{
	/// <summary>
	/// Queued contact updates from tblContactUpdateQueue.
	/// </summary>
	public interface IContactUpdateQueueRepository : IRepository<ContactUpdate, tblContactUpdateQueue>
	{
	}
}
