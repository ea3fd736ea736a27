// Stand-in for Ninject (not served here): a module groups the bindings of one part.
using System;
using Ninject.Syntax;

namespace Ninject.Modules
{
    public abstract class NinjectModule
    {
        public IKernel Kernel { get; private set; }

        public abstract void Load();

        public IBindingToSyntax<T> Bind<T>()
        {
            return Kernel.Bind<T>();
        }

        public IBindingToSyntax<object> Bind(Type service)
        {
            return Kernel.Bind(service);
        }

        public IBindingToSyntax<T> Rebind<T>()
        {
            return Kernel.Rebind<T>();
        }

        internal void OnLoad(IKernel kernel)
        {
            Kernel = kernel;
            Load();
        }
    }
}
