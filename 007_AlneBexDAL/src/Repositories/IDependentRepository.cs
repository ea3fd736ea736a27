/*
 * Extends the generic repository for ContactDependant over tblFamilyInfo with adding and deleting
 * dependents under a parent Contact.
 */
using System.Linq.Expressions;

using LinqLayer;
using AlneBex.DAL.Optimizations;

namespace AlneBex.DAL.Repositories
{
	public interface IDependentRepository : IRepository<ContactDependant, LinqLayer.tblFamilyInfo>
	{
		ContactDependant AddNewDependent(Contact parent);
		void Delete(Contact contact, ContactDependant dependent);
	}
}
