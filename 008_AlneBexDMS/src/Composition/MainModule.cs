/*
 * Binds every class in this assembly to its default interface in the Ninject kernel, by naming
 * convention.
 */
using Ninject.Extensions.Conventions;
using Ninject.Modules;

namespace AlneBex.DMS.Composition
{
    public class MainModule : NinjectModule
    {
        public override void Load()
        {
            this.Kernel.Bind(x => x
                .FromThisAssembly()
                .SelectAllClasses()
                .BindDefaultInterface()
            );
        }
    }
}
