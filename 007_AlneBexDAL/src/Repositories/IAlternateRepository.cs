/*
 * Extends the generic repository for AltContact over tblAltContact with parent-aware add and
 * delete.
 */
using LinqLayer;
using AlneBex.DAL.Optimizations;

namespace AlneBex.DAL.Repositories
{
	public interface IAlternateRepository : IRepository<AltContact, LinqLayer.tblAltContact>
	{
		AltContact AddNewAltContact(Contact parent);
		void Delete(Contact contact, AltContact altContact);
	}
}
