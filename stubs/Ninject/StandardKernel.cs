// Stand-in for Ninject (not served here): a working container. Bindings map a service type to a
// provider (a type built by constructor injection, a method or a constant), transient or
// singleton; concrete classes bind to themselves when nothing else is bound; open generic
// bindings (typeof(Func<>)) serve every closed form.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using Ninject.Activation;
using Ninject.Modules;
using Ninject.Parameters;
using Ninject.Syntax;

namespace Ninject
{
    public class StandardKernel : IKernel
    {
        private readonly Dictionary<Type, List<Binding>> bindings = new Dictionary<Type, List<Binding>>();
        private readonly List<NinjectModule> modules = new List<NinjectModule>();

        public StandardKernel(params NinjectModule[] modules) : this(new NinjectSettings(), modules)
        {
        }

        public StandardKernel(NinjectSettings settings, params NinjectModule[] modules)
        {
            if (settings.LoadExtensions)
            {
                LoadExtensionModules();
            }
            Load(modules);
        }

        public IBindingToSyntax<T> Bind<T>()
        {
            return new BindingBuilder<T>(this, AddBinding(typeof(T)));
        }

        public IBindingToSyntax<object> Bind(Type service)
        {
            return new BindingBuilder<object>(this, AddBinding(service));
        }

        public IBindingToSyntax<T> Rebind<T>()
        {
            lock (bindings)
            {
                bindings.Remove(typeof(T));
            }
            return Bind<T>();
        }

        public void Load(params NinjectModule[] modules)
        {
            foreach (var module in modules)
            {
                lock (this.modules)
                {
                    if (this.modules.Any(m => m.GetType() == module.GetType()))
                    {
                        throw new NotSupportedException($"A module of type {module.GetType().Name} has already been loaded.");
                    }
                    this.modules.Add(module);
                }
                module.OnLoad(this);
            }
        }

        public T Get<T>(params IParameter[] parameters)
        {
            return (T)Get(typeof(T), parameters);
        }

        public object Get(Type service)
        {
            return Get(service, new IParameter[0]);
        }

        public object Get(Type service, params IParameter[] parameters)
        {
            var binding = FindBinding(service);
            if (binding == null)
            {
                throw new ActivationException($"Error activating {service.Name}: no matching bindings are available, and the type is not self-bindable.");
            }
            return binding.Activate(new Context(this, service), parameters);
        }

        public void Dispose()
        {
            List<Binding> all;
            lock (bindings)
            {
                all = bindings.Values.SelectMany(b => b).ToList();
                bindings.Clear();
            }
            foreach (var binding in all)
            {
                binding.DisposeInstance();
            }
        }

        internal object Construct(Type implementation, IParameter[] parameters)
        {
            var constructor = implementation.GetConstructors()
                .OrderByDescending(c => c.GetParameters().Length)
                .FirstOrDefault(c => c.GetParameters().All(p => CanSupply(p, parameters)));
            if (constructor == null)
            {
                throw new ActivationException($"Error activating {implementation.Name}: no constructor has all its parameters bound.");
            }

            var unused = parameters.OfType<TypeMatchingConstructorArgument>().ToList();
            var arguments = constructor.GetParameters().Select(p =>
            {
                var argument = unused.FirstOrDefault(a => p.ParameterType.IsAssignableFrom(a.Type));
                if (argument != null)
                {
                    unused.Remove(argument);
                    return argument.Value;
                }
                if (CanResolve(p.ParameterType))
                {
                    return Get(p.ParameterType);
                }
                return p.DefaultValue;
            }).ToArray();

            try
            {
                return constructor.Invoke(arguments);
            }
            catch (TargetInvocationException e)
            {
                throw new ActivationException($"Error activating {implementation.Name}: {e.InnerException?.Message}", e.InnerException);
            }
        }

        private bool CanSupply(ParameterInfo parameter, IParameter[] parameters)
        {
            return parameters.OfType<TypeMatchingConstructorArgument>().Any(a => parameter.ParameterType.IsAssignableFrom(a.Type))
                || CanResolve(parameter.ParameterType)
                || parameter.HasDefaultValue;
        }

        private bool CanResolve(Type service)
        {
            lock (bindings)
            {
                if (HasBindings(service) || (service.IsGenericType && HasBindings(service.GetGenericTypeDefinition())))
                {
                    return true;
                }
            }
            return IsSelfBindable(service);
        }

        private bool HasBindings(Type service)
        {
            return bindings.TryGetValue(service, out var list) && list.Count > 0;
        }

        private Binding FindBinding(Type service)
        {
            lock (bindings)
            {
                if (!HasBindings(service) && service.IsGenericType && HasBindings(service.GetGenericTypeDefinition()))
                {
                    service = service.GetGenericTypeDefinition();
                }
                if (bindings.TryGetValue(service, out var list) && list.Count > 0)
                {
                    if (list.Count > 1)
                    {
                        throw new ActivationException($"Error activating {service.Name}: more than one matching bindings are available.");
                    }
                    return list[0];
                }
            }

            if (IsSelfBindable(service))
            {
                var self = new Binding(service);
                self.Provider = (context, parameters) => Construct(service, parameters);
                return self;
            }
            return null;
        }

        private static bool IsSelfBindable(Type type)
        {
            return type.IsClass && !type.IsAbstract && !type.IsArray && type != typeof(string)
                && !type.ContainsGenericParameters && !typeof(Delegate).IsAssignableFrom(type)
                && type.GetConstructors().Length > 0;
        }

        private Binding AddBinding(Type service)
        {
            var binding = new Binding(service);
            lock (bindings)
            {
                if (!bindings.TryGetValue(service, out var list))
                {
                    bindings[service] = list = new List<Binding>();
                }
                list.Add(binding);
            }
            return binding;
        }

        /// <summary>
        /// Loads every module class of the Ninject.Extensions.*.dll files in the program's folder.
        /// </summary>
        private void LoadExtensionModules()
        {
            var folder = AppDomain.CurrentDomain.BaseDirectory;
            foreach (var file in Directory.GetFiles(folder, "Ninject.Extensions.*.dll"))
            {
                var assembly = Assembly.Load(AssemblyName.GetAssemblyName(file));
                foreach (var type in assembly.GetExportedTypes().Where(t => typeof(NinjectModule).IsAssignableFrom(t) && !t.IsAbstract && t.GetConstructor(Type.EmptyTypes) != null))
                {
                    Load((NinjectModule)Activator.CreateInstance(type));
                }
            }
        }

        private class Context : IContext, IRequest
        {
            public Context(IKernel kernel, Type service)
            {
                Kernel = kernel;
                Service = service;
            }

            public IKernel Kernel { get; }

            public IRequest Request => this;

            public Type Service { get; }
        }
    }
}
