/*
 * Reads custom report rows through a repository and writes automation settings back through a
 * ReportManager. GetCustomReports runs a caller-supplied query against a fresh repository and
 * wraps each row's table record in a CustomReports object. updateCustomReport copies only the
 * automation settings from one report onto the stored report with a given ID, then saves it.
 */
using Common.Logging;
using LinqLayer;
using AlneBex.DAL.Repositories;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;

namespace CustomReportsAutomation.Module.Services
{
    public class CustomReportsService : ICustomReportsService
    {
        /// <summary>
        /// This is a factory rather than an instance, so each call gets its own repository and
        /// disposes it when done.
        /// </summary>
        private readonly Func<ICustomReportsRepository> _customReportsRepositoryFactory;
        private readonly ILog _logger;

        public CustomReportsService(Func<ICustomReportsRepository> customReportsRepositoryFactory,
                                    ILoggerFactoryAdapter loggerFactory)
        {
            _customReportsRepositoryFactory = customReportsRepositoryFactory;
            _logger = loggerFactory.GetLogger(GetType());
        }

        public List<CustomReports> GetCustomReports(Expression<Func<PelriNorDataContext, IQueryable<ReportsCustom>>> query)
        {
            var customReports = new List<CustomReports>();

            using (var customReportsRepository = _customReportsRepositoryFactory())
            {
                (customReportsRepository.Get(query, null, null)).ToList().ForEach(report =>
                {
                    customReports.Add(new CustomReports(report.ReportsCustomTable));
                });
            }

            return customReports;
        }

        public void updateCustomReport(CustomReports soruceReport, int customReportID)
        {
            var reportManager = default(ReportManager);

            // Picks the manager for the report's group by matching the stored int against the enum
            // values. For example, a Group equal to (int)ReportManager.Group.AR builds an AR
            // manager.
            switch (soruceReport.Group)
            {
                case (int)ReportManager.Group.WIP:
                    reportManager = new ReportManager(ReportManager.Group.WIP);
                    break;
                case (int)ReportManager.Group.AR:
                    reportManager = new ReportManager(ReportManager.Group.AR);
                    break;
                case (int)ReportManager.Group.AP:
                    reportManager = new ReportManager(ReportManager.Group.AP);
                    break;
                case (int)ReportManager.Group.GL:
                    reportManager = new ReportManager(ReportManager.Group.GL);
                    break;
                case (int)ReportManager.Group.Other:
                    reportManager = new ReportManager(ReportManager.Group.Other);
                    break;
            }

            var targetReport = reportManager.GetCustomReport(customReportID);
            
            // Only AutomationSettings is copied; every other field of the stored report stays as
            // loaded.
            targetReport.AutomationSettings = soruceReport.AutomationSettings;

            reportManager.Save(targetReport);

            _logger.Trace($"[Custom Report Service] Updated custom report with CustomReportID = {customReportID}.");
        }
    }
}
