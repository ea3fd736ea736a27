/*
 * Provides ContactType values backed by valTblContactType rows. Create and Get are the members
 * that reach the ContactTypeManager produced by the factory. A null optimization profile reaches
 * the manager as null options, and the repository disposes the manager with itself.
 */
using LinqLayer;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;

namespace AlneBex.DAL.Repositories
{
    public class ContactTypeRepository : IContactTypeRepository
    {
        private LinqLayer.ContactTypeManager contactTypeManager = null;
        private ContactTypeManager ContactTypeManager => contactTypeManager;
        public ContactTypeRepository(Func<ContactTypeManager> contactTypeManagerFactory)
        {
            contactTypeManager = contactTypeManagerFactory();
        }

        public ContactType Create()
        {
            // The new ContactType comes from the manager's AddNew, and this method adds no
            // persistence step of its own.
            return ContactTypeManager.AddNew();
        }

        public void Delete(ContactType item)
        {
            throw new NotImplementedException();
        }

        public IList<ContactType> Get(Expression<Func<PelriNorDataContext, IQueryable<valTblContactType>>> query, Func<IQueryable<valTblContactType>, IQueryable<valTblContactType>> applyAfterCompilation, Optimizations.IOptimizationProfile optimization)
        {
            return ContactTypeManager.LoadQuery(query, applyAfterCompilation, optimization?.Options);
        }

        public void Save(ContactType item)
        {
            throw new NotImplementedException();
        }

        public void Save()
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// Dispose leaves the field null, so the repository must not be used afterwards.
        /// </summary>
        public void Dispose()
        {
            contactTypeManager.Dispose();
            contactTypeManager = null;
        }
    }
}
