using System;
using System.Collections.Generic;
using System.Linq;
using LinqLayer;
using static LinqLayer.MyCompany;

namespace AlroLor.Module.Services
{
    public class MyCompany2Service : IMyCompany2Service
    {
        private readonly Func<PelriNorDataContext> _dataContextFactory;

        public MyCompany2Service(Func<PelriNorDataContext> dataContextFactory)
        {
            _dataContextFactory = dataContextFactory;
        }

        public MyCompanyInfo2 GetMyCompany2Record(Func<MyCompanyInfo2, bool> predicate)
        {
            return GetMyCompany2Records(predicate).FirstOrDefault();
        }

        public List<MyCompanyInfo2> GetMyCompany2Records(Func<MyCompanyInfo2, bool> predicate = null)
        {
            using (var db = _dataContextFactory())
            {
                return db.tblMyCompanyInfo2s.ToList().Select(x => new MyCompanyInfo2(x)).Where(predicate ?? (x => true)).ToList();
            }
        }

        /// <summary>Writes the record's Exchange token cache, the one field this module changes.</summary>
        public void UpdateMyCompany2Record(MyCompanyInfo2 myCompany2)
        {
            using (var db = _dataContextFactory())
            {
                var row = db.tblMyCompanyInfo2s.First(x => x.fldCompanyID == myCompany2.CompanyID);
                row.ExchangeTokenCache = myCompany2.ExchangeTokenCache;
                db.SubmitChanges();
            }
        }
    }
}
