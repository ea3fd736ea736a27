/*
 * Binds every class in this assembly to its default interface, then rebinds IPortal2JobScheduler
 * to Portal2JobScheduler in singleton scope so every consumer shares one scheduler.
 */
using Ninject;
using Ninject.Extensions.Conventions;
using Ninject.Modules;
using Portal2.Module.Jobs;

namespace Portal2.Module
{
    public class Portal2Module : NinjectModule
    {
        public override void Load()
        {
            Kernel.Bind(x => x
                .FromThisAssembly()
                .SelectAllClasses()
                .BindDefaultInterface());

            Rebind<IPortal2JobScheduler>().To<Portal2JobScheduler>().InSingletonScope();
        }
    }
}
