using LinqLayer;
using AlneBex.DAL.Optimizations;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;

namespace AlneBex.DAL.Repositories
{
    /// <summary>
    /// Contacts from tblContacts, with full create, delete, query and save support through
    /// ContactManager.
    /// </summary>
    public class ContactRepository : IContactRepository
    {
        private ContactManager contactManager = null;
        private ContactManager ContactManager => contactManager;

        public ContactRepository(Func<ContactManager> contactManagerFactory)
        {
            contactManager = contactManagerFactory();
        }

        public Contact Create()
        {
            return ContactManager.AddNew();
        }

        /// <summary>
        /// Passes false as the manager's second argument, as the sibling repositories do.
        /// </summary>
        public void Delete(Contact item)
        {
            ContactManager.Delete(item, false);
        }

        public IList<Contact> Get(Expression<Func<PelriNorDataContext, IQueryable<tblContact>>> query, Func<IQueryable<tblContact>, IQueryable<tblContact>> applyAfterCompilation = null, IOptimizationProfile optimization = null)
        {
            return ContactManager.LoadQuery(query, applyAfterCompilation, optimization?.Options);
        }

        public void Save(Contact item)
        {
            ContactManager.Save(item);
        }

        public void Save()
        {
            ContactManager.Save();
        }

        public void Dispose()
        {
            contactManager.Dispose();
            contactManager = null;
        }
    }
}
