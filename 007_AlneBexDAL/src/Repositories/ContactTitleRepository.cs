/*
 * Provides ContactTitle values backed by valTblTitle rows. Create and Get are the members that
 * reach the ContactTitleManager produced by the factory. A null optimization profile reaches the
 * manager as null options, and the repository disposes the manager with itself.
 */
using LinqLayer;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;

namespace AlneBex.DAL.Repositories
{
    public class ContactTitleRepository : IContactTitleRepository
    {
        private LinqLayer.ContactTitleManager contactTitleManager = null;
        private ContactTitleManager ContactTitleManager => contactTitleManager;
        public ContactTitleRepository(Func<ContactTitleManager> contactTitleManagerFactory)
        {
            contactTitleManager = contactTitleManagerFactory();
        }

        public ContactTitle Create()
        {
            // The new ContactTitle comes from the manager's AddNew, and this method adds no
            // persistence step of its own.
            return ContactTitleManager.AddNew();
        }

        public void Delete(ContactTitle item)
        {
            throw new NotImplementedException();
        }

        public IList<ContactTitle> Get(Expression<Func<PelriNorDataContext, IQueryable<valTblTitle>>> query, Func<IQueryable<valTblTitle>, IQueryable<valTblTitle>> applyAfterCompilation, Optimizations.IOptimizationProfile optimization)
        {
            return ContactTitleManager.LoadQuery(query, applyAfterCompilation, optimization?.Options);
        }

        public void Save(ContactTitle item)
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
            contactTitleManager.Dispose();
            contactTitleManager = null;
        }
    }
}
