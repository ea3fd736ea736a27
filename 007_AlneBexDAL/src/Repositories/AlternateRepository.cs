/*
 * Manages alternate contacts through a ContactManager. New AltContact records are added under a
 * parent Contact, queried from tblAltContact expressions, saved one at a time, and deleted with
 * their owning Contact supplied. Delete and Save on whole Contact objects also go through the same
 * manager, which is created once by the factory and disposed with the repository.
 */
using LinqLayer;
using AlneBex.DAL.Optimizations;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;

namespace AlneBex.DAL.Repositories
{
    public class AlternateRepository : IAlternateRepository
    {
        private LinqLayer.ContactManager contactManager = null;
        private ContactManager ContactManager => contactManager;
        public AlternateRepository(Func<ContactManager> contactManagerFactory)
        {
            contactManager = contactManagerFactory();
        }

        /// <summary>
        /// The manager creates the alternate contact against the given parent; this method makes no
        /// save call of its own.
        /// </summary>
        public AltContact AddNewAltContact(Contact parent)
        {
            return ContactManager.AddAltContact(parent);
        }

        public void Delete(Contact item)
        {
            // Deletes the whole Contact, passing false as the manager's second argument.
            ContactManager.Delete(item, false);
        }

        public IList<AltContact> Get(Expression<Func<PelriNorDataContext, IQueryable<tblAltContact>>> query, Func<IQueryable<tblAltContact>, IQueryable<tblAltContact>> applyAfterCompilation, IOptimizationProfile optimization)
        {
            return ContactManager.LoadQuery(query, applyAfterCompilation, optimization?.Options);
        }

        public void Save(Contact item)
        {
            ContactManager.Save(item);
        }
        #region necessary fulifillment of IRepository
        public AltContact Create()
        {
            throw new NotImplementedException();
        }
        /// <summary>
        /// Deleting an alternate contact takes its parent Contact as well, and both are forwarded
        /// to DeleteAltContact.
        /// </summary>
        public void Delete(Contact contact, AltContact altContact)
        {
            ContactManager.DeleteAltContact(contact, altContact);
        }

        public void Save(AltContact item)
        {
            // Persists an alternate contact through SaveAltContact rather than the Contact-level
            // Save above.
            ContactManager.SaveAltContact(item);
        }

        public void Save()
        {
            throw new NotImplementedException();
        }

        public void Delete(AltContact item)
        {
            throw new NotImplementedException();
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
