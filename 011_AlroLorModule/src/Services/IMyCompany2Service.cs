using System;
using System.Collections.Generic;
using static LinqLayer.MyCompany;

namespace AlroLor.Module.Services
{
    /// <summary>The companies' second settings records (tblMyCompanyInfo2), where the Exchange token caches are kept.</summary>
    public interface IMyCompany2Service
    {
        MyCompanyInfo2 GetMyCompany2Record(Func<MyCompanyInfo2, bool> predicate);

        List<MyCompanyInfo2> GetMyCompany2Records(Func<MyCompanyInfo2, bool> predicate = null);

        void UpdateMyCompany2Record(MyCompanyInfo2 myCompany2);
    }
}
