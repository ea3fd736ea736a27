/*
 * Manages dependants of a contact through a ContactManager. New ContactDependant records are added
 * under a parent Contact, queried from tblFamilyInfo expressions, saved with SaveDependent, and
 * deleted with DeleteDependent given the owning Contact. AddNewDependent, Delete(Contact), Get and
 * the members in the dependents region are the ones that reach the manager. The manager comes from
 * the factory once and is disposed with the repository.
 */
using LinqLayer;
using AlneBex.DAL.Optimizations;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;

namespace AlneBex.DAL.Repositories
{
    public class DependentRepository : IDependentRepository
    {
        private LinqLayer.ContactManager contactManager = null;
        private ContactManager ContactManager => contactManager;

        public DependentRepository(Func<ContactManager> contactManagerFactory)
        {
            contactManager = contactManagerFactory();
        }

        /// <summary>
        /// The manager creates the dependant against the given parent, and this method makes no
        /// save call of its own.
        /// </summary>
        public ContactDependant AddNewDependent(Contact parent)
        {
            return ContactManager.AddDependent(parent);
        }

        public void Delete(Contact item)
        {
            // Deletes the whole Contact, passing false as the manager's second argument.
            ContactManager.Delete(item, false);
        }

        public IList<ContactDependant> Get(Expression<Func<PelriNorDataContext, IQueryable<tblFamilyInfo>>> query, Func<IQueryable<tblFamilyInfo>, IQueryable<tblFamilyInfo>> applyAfterCompilation, IOptimizationProfile optimization)
        {
            return ContactManager.LoadQuery(query, applyAfterCompilation, optimization?.Options);
        }

        public void Save(Contact item)
        {
            throw new NotImplementedException();
        }

        public void Save()
        {
            throw new NotImplementedException();
        }

        #region necessary fulifillment of IRepository
        public ContactDependant Create()
        {
            throw new NotImplementedException();
        }

        public void Delete(ContactDependant dependent)
        {
            throw new NotImplementedException();
        }
        #endregion
        #region The required delete and save functionality to properly manage DEPENDENTS
        /// <summary>
        /// Removing a dependant also takes its owning Contact, because the manager's
        /// DeleteDependent receives both.
        /// </summary>
        public void Delete(Contact contact, ContactDependant dependent)
        {
            ContactManager.DeleteDependent(contact, dependent);
        }
        /// <summary>
        /// This is the overload that persists a dependant, and it goes through SaveDependent.
        /// </summary>
        public void Save(ContactDependant item)
        {
            ContactManager.SaveDependent(item);
        }
        #endregion
        #region Dispose
        /// <summary>
        /// Dispose leaves the field null, so no member may be called afterwards.
        /// </summary>
        public void Dispose()
        {
            contactManager.Dispose();
            contactManager = null;
        }
        #endregion
    }
}
