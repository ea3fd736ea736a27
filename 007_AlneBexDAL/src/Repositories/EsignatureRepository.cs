/*
 * Loads ESignInformation objects from ESignatureInfo query expressions and saves them through one
 * ESignInformationManager built by the factory. Get defaults its transform and profile to null, so
 * it can be called with the query alone, and a null profile reaches the manager as null options.
 * The repository disposes the manager when it is disposed.
 */
using LinqLayer;
using AlneBex.DAL.Optimizations;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;

namespace AlneBex.DAL.Repositories
{
    /// <summary>
    /// Supports queries and saves only; Create and Delete throw
    /// NotImplementedException.
    /// </summary>
    public class EsignatureRepository : IEsignatureRepository
    {
        private ESignInformationManager esignInformationManager = null;
        private ESignInformationManager EsignInformationManager => esignInformationManager;
        /// <summary>
        /// The factory runs once here, and its manager serves every later call.
        /// </summary>
        public EsignatureRepository(Func<ESignInformationManager> esignInformationManagerFactory)
        {
            esignInformationManager = esignInformationManagerFactory();
        }

        public ESignInformation Create()
        {
            throw new NotImplementedException();
        }

        public void Delete(ESignInformation item)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// The field is null after this runs, so the repository must not be used or disposed again.
        /// </summary>
        public void Dispose()
        {
            esignInformationManager.Dispose();
            esignInformationManager = null;
        }

        public IList<ESignInformation> Get(Expression<Func<PelriNorDataContext, IQueryable<ESignatureInfo>>> query, Func<IQueryable<ESignatureInfo>, IQueryable<ESignatureInfo>> applyAfterCompilation = null, IOptimizationProfile optimization = null)
        {
            // Both optional arguments pass through, and of the profile only its Options are handed
            // on.
            return EsignInformationManager.LoadQuery(query, applyAfterCompilation, optimization?.Options);
        }

        public void Save(ESignInformation item)
        {
            EsignInformationManager.Save(item);
        }

        /// <summary>
        /// The parameterless Save is the manager's own Save, not a save of one particular item.
        /// </summary>
        public void Save()
        {
            EsignInformationManager.Save();
        }
    }
}
