/*
 * Reads and saves ESignSettings for a single company. The constructor passes companyID to the
 * factory, so the ESignSettingsManager, and every query and save made through it, is tied to that
 * company for the repository's lifetime. Get and both Save overloads forward to the manager, with
 * Get's transform and profile defaulting to null, and the manager is disposed with the repository.
 */
using LinqLayer;
using AlneBex.DAL.Optimizations;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;

namespace AlneBex.DAL.Repositories
{
    public class EsignatureSettingsRepository : IEsignatureSettingsRepository
    {
        private ESignSettingsManager esignSettingsManager = null;
        private ESignSettingsManager ESignSettingsManager => esignSettingsManager;
        /// <summary>
        /// companyID is used only here, handed to the factory, and is not stored, so working with
        /// another company needs a new repository.
        /// </summary>
        public EsignatureSettingsRepository(Func<int, ESignSettingsManager> esignSettingsManagerFactory, int companyID)
        {
            esignSettingsManager = esignSettingsManagerFactory(companyID);
        }

        public ESignSettings Create()
        {
            throw new NotImplementedException();
        }

        public void Delete(ESignSettings item)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// After this the field is null, so any further call throws NullReferenceException.
        /// </summary>
        public void Dispose()
        {
            esignSettingsManager.Dispose();
            esignSettingsManager = null;
        }

        public IList<ESignSettings> Get(Expression<Func<PelriNorDataContext, IQueryable<ESignatureSettings>>> query, Func<IQueryable<ESignatureSettings>, IQueryable<ESignatureSettings>> applyAfterCompilation = null, IOptimizationProfile optimization = null)
        {
            // A null optimization profile reaches the manager as null options.
            return ESignSettingsManager.LoadQuery(query, applyAfterCompilation, optimization?.Options);
        }

        public void Save(ESignSettings item)
        {
            ESignSettingsManager.Save(item);
        }

        public void Save()
        {
            ESignSettingsManager.Save();
        }
    }
}
