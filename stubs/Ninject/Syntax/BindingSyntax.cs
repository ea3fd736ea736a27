// Stand-in for Ninject (not served here): the fluent binding syntax the suite calls.
using System;
using Ninject.Activation;
using Ninject.Parameters;

namespace Ninject.Syntax
{
    public interface IBindingToSyntax<T>
    {
        IBindingInSyntax<T> To<TImplementation>() where TImplementation : T;

        IBindingInSyntax<T> To(Type implementation);

        IBindingInSyntax<T> ToSelf();

        IBindingInSyntax<T> ToMethod(Func<IContext, T> method);

        IBindingInSyntax<T> ToConstant(T value);
    }

    public interface IBindingInSyntax<T>
    {
        /// <summary>One instance for the life of the kernel, made on first request.</summary>
        void InSingletonScope();
    }

    internal class BindingBuilder<T> : IBindingToSyntax<T>, IBindingInSyntax<T>
    {
        private readonly StandardKernel kernel;
        private readonly Binding binding;

        public BindingBuilder(StandardKernel kernel, Binding binding)
        {
            this.kernel = kernel;
            this.binding = binding;
        }

        public IBindingInSyntax<T> To<TImplementation>() where TImplementation : T
        {
            return To(typeof(TImplementation));
        }

        public IBindingInSyntax<T> To(Type implementation)
        {
            binding.Provider = (context, parameters) => kernel.Construct(implementation, parameters);
            return this;
        }

        public IBindingInSyntax<T> ToSelf()
        {
            return To(binding.Service);
        }

        public IBindingInSyntax<T> ToMethod(Func<IContext, T> method)
        {
            binding.Provider = (context, parameters) => method(context);
            return this;
        }

        public IBindingInSyntax<T> ToConstant(T value)
        {
            binding.Provider = (context, parameters) => value;
            return this;
        }

        public void InSingletonScope()
        {
            binding.Singleton = true;
        }
    }

    internal class Binding
    {
        private readonly object sync = new object();
        private bool created;
        private object instance;

        public Binding(Type service)
        {
            Service = service;
        }

        public Type Service { get; }

        public Func<IContext, IParameter[], object> Provider { get; set; }

        public bool Singleton { get; set; }

        public object Activate(IContext context, IParameter[] parameters)
        {
            if (Provider == null)
            {
                throw new ActivationException($"Error activating {Service.Name}: the binding names no target.");
            }
            if (!Singleton)
            {
                return Provider(context, parameters);
            }
            lock (sync)
            {
                if (!created)
                {
                    instance = Provider(context, parameters);
                    created = true;
                }
                return instance;
            }
        }

        public void DisposeInstance()
        {
            lock (sync)
            {
                (instance as IDisposable)?.Dispose();
                instance = null;
                created = false;
            }
        }
    }
}
