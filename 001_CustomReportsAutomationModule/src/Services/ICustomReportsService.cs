/*
 * Reads custom reports through a query over the data context and saves one report by ID.
 */
using LinqLayer;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;


namespace CustomReportsAutomation.Module.Services
{
    public interface ICustomReportsService
    {
        List<CustomReports> GetCustomReports(Expression<Func<PelriNorDataContext, IQueryable<ReportsCustom>>> query);
        void updateCustomReport(CustomReports soruceReport, int customReportID);
    }
}
