// Stand-in for Ninject (not served here): the kernel interface with only the members the suite calls.
using System;
using Ninject.Modules;
using Ninject.Parameters;
using Ninject.Syntax;

namespace Ninject
{
    public interface IKernel : IDisposable
    {
        IBindingToSyntax<T> Bind<T>();

        /// <summary>Binds a service type, also an open generic one such as typeof(Func&lt;&gt;).</summary>
        IBindingToSyntax<object> Bind(Type service);

        /// <summary>Drops the service's bindings, then binds it anew.</summary>
        IBindingToSyntax<T> Rebind<T>();

        void Load(params NinjectModule[] modules);

        T Get<T>(params IParameter[] parameters);

        object Get(Type service);

        object Get(Type service, params IParameter[] parameters);
    }

    public class NinjectSettings
    {
        /// <summary>When true the kernel loads the modules of the Ninject.Extensions.*.dll beside the program.</summary>
        public bool LoadExtensions { get; set; } = true;
    }

    public class ActivationException : Exception
    {
        public ActivationException(string message) : base(message) { }

        public ActivationException(string message, Exception innerException) : base(message, innerException) { }
    }

    /// <summary>
    /// Marks a parameter that wants a named binding. This stand-in has no named bindings (no part
    /// names one), so the kernel resolves such a parameter by its type alone.
    /// </summary>
    [AttributeUsage(AttributeTargets.Parameter | AttributeTargets.Property | AttributeTargets.Field)]
    public class NamedAttribute : Attribute
    {
        public NamedAttribute(string name)
        {
            Name = name;
        }

        public string Name { get; }
    }
}
