using System;
using Common.Logging;
using Microsoft.Exchange.WebServices.Data;
using AlneBex.Jobs;
using AlroLor.Module.Services;

namespace AlroLor.Module.Jobs
{
    /// <summary>
    /// The task sync job. The task module (ExchangeTasksModule) has no sync steps yet, so a pass
    /// only checks the connection and that the employee's task folder can be opened.
    /// </summary>
    public class TaskSyncJob : EmployeeSyncJob
    {
        public TaskSyncJob(ILoggerFactoryAdapter loggerFactory, Func<IJob> jobFactory, int employeeID, IEmployeeService employeeService,
            IExchangeServiceManagement exchangeServiceManagement)
            : base(loggerFactory, jobFactory, "TaskSyncJob", employeeID, employeeService, exchangeServiceManagement)
        {
        }

        protected override void Run()
        {
            var exchangeService = Connect(out var employee);
            if (exchangeService == null)
            {
                return;
            }
            var folder = Folder.Bind(exchangeService, string.IsNullOrEmpty(employee.ExchangeTaskFolderToSync) ? new FolderId(WellKnownFolderName.Tasks) : new FolderId(employee.ExchangeTaskFolderToSync));
            _logger.Trace(string.Format("[OMX] [{0}] Task folder {1} reached; the task module has no sync steps.", _syncJobName, folder.DisplayName));
        }
    }
}
