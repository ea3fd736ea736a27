using Ninject.Extensions.Conventions;
using Ninject.Modules;
using AlroLor.Module.Jobs;

namespace AlroLor.Module
{
    /// <summary>
    /// The Exchange module's bindings. The connections and the job scheduler are singletons, so the
    /// transport handler, the jobs and the start-up module share them. The mapper comes from the
    /// service, which builds one from every module's profiles.
    /// </summary>
    public class AlroLorModule : NinjectModule
    {
        public override void Load()
        {
            Kernel.Bind(x => x
                .FromThisAssembly()
                .SelectAllClasses()
                .BindDefaultInterface());

            Rebind<IExchangeServiceManagement>().To<ExchangeServiceManagement>().InSingletonScope();
            Rebind<IExchangeJobScheduler>().To<ExchangeJobScheduler>().InSingletonScope();
        }
    }
}
