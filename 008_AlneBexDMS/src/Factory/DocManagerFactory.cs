using System;
using System.Collections.Generic;

namespace AlneBex.DMS.Factory
{
    /// <summary>
    /// Returns one IDocManager per company, shared for the life of the process.
    /// </summary>
    public class DocManagerFactory : IDocManagerFactory
    {
        #region Members

        /// <summary>
        /// The cache is static, so it is shared across all factory instances. Access is locked,
        /// so concurrent first calls for a company create only one instance.
        /// </summary>
        private static readonly Dictionary<int, IDocManager> cache = new Dictionary<int, IDocManager>();
        private readonly Func<IDocManager> docManagerFactory;

        #endregion Members

        public DocManagerFactory(Func<IDocManager> docManagerFactory)
        {
            this.docManagerFactory = docManagerFactory;
        }

        public IDocManager GetOrCreate(int companyId)
        {
            lock (cache)
            {
                if (!cache.ContainsKey(companyId))
                {
                    // The injected delegate makes a new instance. The cache owns it, and nothing here
                    // disposes it.
                    IDocManager docManager = docManagerFactory.Invoke();
                    cache.Add(companyId, docManager);
                }

                return cache[companyId];
            }
        }
    }
}
