/*
 * Extends the generic repository for Note over tblNote with an IsEditable operation.
 */
using System.Linq.Expressions;

using LinqLayer;
using AlneBex.DAL.Optimizations;

namespace AlneBex.DAL.Repositories
{
	public interface INotesRepository : IRepository<Note, LinqLayer.tblNote>
	{
		void IsEditable();
	}
}
