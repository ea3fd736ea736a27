/*
 * Registers the queue handler services with Ninject and ties job start and stop to the host
 * module's lifecycle. Load first binds classes in this assembly by convention, then replaces three
 * of those bindings with singletons. One of these is the cloud file service, built from
 * credentials in the app settings. QueueHandlersStartUpModule gets the scheduler by injection,
 * starts all jobs in Initialize and stops them in Uninitialize, then releases its references.
 */
using System.Configuration;
using Common.Logging;
using Ninject;
using Ninject.Extensions.Conventions;
using Ninject.Modules;
using AlneBex.Client.Initialization;
using QueueHandler.Module.Classes;
using QueueHandler.Module.Jobs.Queue_Job_Scheduler;
using QueueHandler.Module.Modules.Queue_Jobs_Module;
using net.openstack.Core.Domain;
using net.openstack.Providers.Rackspace;
using QueueHandler.Module.Services;

namespace QueueHandler.Module.Ioc
{
    public class QueueHandlersModule : NinjectModule
    {
        public override void Load()
        {
            //Multiple Bindings
            Kernel.Bind(x => x.FromThisAssembly().SelectAllClasses().BindDefaultInterface());

            // Singleton scope gives every consumer the same job module and scheduler, so
            // StopAllJobs in Uninitialize reaches the jobs that Initialize started.
            Rebind<IQueueJobsModule>().To<QueueJobsModule>().InSingletonScope();
            Rebind<IQueueJobScheduler>().To<QueueJobScheduler>().InSingletonScope();

            // The factory runs once, on first resolution; a missing app setting key gives null for
            // the API key or user name.
            Rebind<IRackSpaceCloudService>()
                .ToMethod(x => new RackSpaceCloudService(new CloudFilesProvider(new CloudIdentityProvider(new CloudIdentity
                {
                    APIKey = ConfigurationManager.AppSettings["CloudFiles.ApiKey"],
                    Username =  ConfigurationManager.AppSettings["CloudFiles.User"]
                })), Kernel.Get<ILoggerFactoryAdapter>())).InSingletonScope();
        }
    }

    public class QueueHandlersStartUpModule : OTXModuleInitializer
    {
        private ILog _logger;

        //Add any required services this module may need
        private IQueueJobScheduler _queueJobScheduler;

        public QueueHandlersStartUpModule(ILoggerFactoryAdapter loggerFactory, IQueueJobScheduler queueJobScheduler)
        {
            _logger = loggerFactory.GetLogger(GetType());
            _queueJobScheduler = queueJobScheduler;
        }

        #region IModuleInitializer Members

        public override void Initialize()
        {
            _logger.Debug(
                "[Queue Handlers] ***************************************Starting Queue Handlers***************************************");

            _queueJobScheduler.StartAllJobs();

            _logger.Trace("[Queue Handlers] Queue Handlers Started.");

        }

        public override void Uninitialize()
        {
            _logger.Trace("[Queue Handlers] Stopping Queue Handlers.");

            // Uninitialize sets the scheduler to null, so this check makes a second call skip
            // stopping.
            if (_queueJobScheduler != null)
            {
                _queueJobScheduler.StopAllJobs();
            }

            _queueJobScheduler = null;

            _logger.Debug(
                "[Queue Handlers] ***************************************Queue Handlers Stopped***************************************");
            // Both fields are null from here on, so this instance cannot be initialized again.
            _logger = null;
        }

        #endregion
    }
}
