using LinqLayer;
using AlneBex.DAL.Optimizations;
using System;
using System.Collections.Generic;
using System.Data.Linq;
using System.Linq;
using System.Linq.Expressions;

namespace AlneBex.DAL.Repositories.MyCompany
{
    /// <summary>
    /// Reads company records (tblMyCompanyInfo) through one data context that lives as long as the
    /// repository; LinqLayer has no manager for them. Only reading is supported.
    /// </summary>
    public class MyCompany1Repository : IMyCompany1Repository
    {
        private PelriNorDataContext db;

        public MyCompany1Repository(Func<PelriNorDataContext> dataContextFactory)
        {
            db = dataContextFactory();
        }

        public LinqLayer.MyCompany.MyCompanyInfo1 Create()
        {
            throw new NotImplementedException();
        }

        public void Delete(LinqLayer.MyCompany.MyCompanyInfo1 item)
        {
            throw new NotImplementedException();
        }

        public IList<LinqLayer.MyCompany.MyCompanyInfo1> Get(Expression<Func<PelriNorDataContext, IQueryable<tblMyCompanyInfo>>> query, Func<IQueryable<tblMyCompanyInfo>, IQueryable<tblMyCompanyInfo>> applyAfterCompilation = null, IOptimizationProfile optimization = null)
        {
            if (optimization != null)
            {
                db.LoadOptions = optimization.Options;
            }
            var rows = CompiledQuery.Compile(query)(db);
            return (applyAfterCompilation?.Invoke(rows) ?? rows).AsEnumerable()
                .Select(row => new LinqLayer.MyCompany.MyCompanyInfo1(row)).ToList();
        }

        public void Save(LinqLayer.MyCompany.MyCompanyInfo1 item)
        {
            throw new NotImplementedException();
        }

        public void Save()
        {
            throw new NotImplementedException();
        }

        public void Dispose()
        {
            db.Dispose();
            db = null;
        }
    }
}
