// Stand-in for Ninject.Extensions.Conventions (not served here): the selection and binding steps
// the suite calls.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.CompilerServices;

namespace Ninject.Extensions.Conventions.Syntax
{
    public interface IFromSyntax
    {
        ISelectSyntax FromThisAssembly();
    }

    public interface ISelectSyntax
    {
        IBindSyntax SelectAllClasses();
    }

    public interface IBindSyntax
    {
        /// <summary>Binds each class to the interface named I + its own name.</summary>
        void BindDefaultInterface();

        /// <summary>Binds each class to every interface whose name without the I ends its own name.</summary>
        void BindDefaultInterfaces();
    }

    internal class ConventionSyntax : IFromSyntax, ISelectSyntax, IBindSyntax
    {
        private readonly IKernel kernel;
        private Assembly assembly;
        private IEnumerable<Type> classes;

        public ConventionSyntax(IKernel kernel)
        {
            this.kernel = kernel;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public ISelectSyntax FromThisAssembly()
        {
            assembly = Assembly.GetCallingAssembly();
            return this;
        }

        public IBindSyntax SelectAllClasses()
        {
            classes = assembly.GetExportedTypes().Where(t => t.IsClass && !t.IsAbstract && !t.IsGenericTypeDefinition).ToList();
            return this;
        }

        public void BindDefaultInterface()
        {
            BindInterfaces((type, name) => name == type.Name);
        }

        public void BindDefaultInterfaces()
        {
            BindInterfaces((type, name) => type.Name.EndsWith(name, StringComparison.Ordinal));
        }

        private void BindInterfaces(Func<Type, string, bool> matches)
        {
            foreach (var type in classes)
            {
                foreach (var service in type.GetInterfaces().Where(i => !i.IsGenericType && i.Name.StartsWith("I") && matches(type, i.Name.Substring(1))))
                {
                    kernel.Bind(service).To(type);
                }
            }
        }
    }
}
