/*
 * Exposes queued contact updates, stored as tblContactUpdateQueue rows, as ContactUpdate objects
 * through one ContactUpdateManager. Every member forwards to the manager, using AddNew for Create,
 * Delete for Delete, LoadQuery for Get and Save for both Save overloads. Ordering and persistence
 * rules are therefore the manager's. The manager is created once by the factory and disposed by
 * the repository, which must not be used afterwards.
 */
using LinqLayer;
using AlneBex.DAL.Optimizations;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;

namespace AlneBex.DAL.Repositories
{
    public class ContactUpdateQueueRepository : IContactUpdateQueueRepository
    {
        private LinqLayer.ContactUpdateManager contactUpdateManager = null;
        private ContactUpdateManager ContactUpdateManager => contactUpdateManager;
        public ContactUpdateQueueRepository(Func<ContactUpdateManager> contactUpdateManagerFactory)
        {
            contactUpdateManager = contactUpdateManagerFactory();
        }
        public ContactUpdate Create()
        {
            return ContactUpdateManager.AddNew();
        }
        public void Delete(ContactUpdate item)
        {
            ContactUpdateManager.Delete(item);
        }
        public IList<ContactUpdate> Get(Expression<Func<PelriNorDataContext, IQueryable<tblContactUpdateQueue>>> query, Func<IQueryable<tblContactUpdateQueue>, IQueryable<tblContactUpdateQueue>> applyAfterCompilation, IOptimizationProfile optimization)
        {
            // A null optimization profile reaches the manager as null options.
            return ContactUpdateManager.LoadQuery(query, applyAfterCompilation, optimization?.Options);
        }
        public void Save(ContactUpdate item)
        {
            ContactUpdateManager.Save(item);
        }

        /// <summary>
        /// The parameterless overload calls the manager's own parameterless Save, which is distinct
        /// from saving one given item.
        /// </summary>
        public void Save()
        {
            ContactUpdateManager.Save();
        }

        public void Dispose()
        {
            // Nulling the field makes any later call, including a second Dispose, throw
            // NullReferenceException.
            contactUpdateManager.Dispose();
            contactUpdateManager = null;
        }
    }
}
