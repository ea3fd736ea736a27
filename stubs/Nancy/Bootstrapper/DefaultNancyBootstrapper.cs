// Stand-in for Nancy 1.x (not served here): finds the module classes of the loaded assemblies that reference Nancy and
// makes them per request through a factory (a container's resolve, or a plain constructor call).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

namespace Nancy.Bootstrapper
{
    public interface INancyBootstrapper
    {
        IEnumerable<NancyModule> GetAllModules(NancyContext context);
    }

    public class DefaultNancyBootstrapper : INancyBootstrapper
    {
        private readonly Func<Type, object> moduleFactory;
        private readonly Lazy<Type[]> moduleTypes = new Lazy<Type[]>(FindModuleTypes);

        public DefaultNancyBootstrapper(Func<Type, object> moduleFactory)
        {
            this.moduleFactory = moduleFactory;
        }

        public IEnumerable<NancyModule> GetAllModules(NancyContext context)
        {
            return moduleTypes.Value.Select(type => (NancyModule)moduleFactory(type));
        }

        private static Type[] FindModuleTypes()
        {
            // Like Nancy, only assemblies that reference Nancy are scanned: under Mono a type of another
            // assembly can fail to load even when GetTypes hands it back (LinqLayer's WPF screens).
            var nancy = typeof(NancyModule).Assembly.GetName().Name;
            return AppDomain.CurrentDomain.GetAssemblies()
                .Where(assembly => assembly.GetReferencedAssemblies().Any(name => name.Name == nancy))
                .SelectMany(assembly =>
                {
                    try
                    {
                        return assembly.GetTypes();
                    }
                    catch (ReflectionTypeLoadException e)
                    {
                        return e.Types.Where(t => t != null).ToArray();
                    }
                })
                .Where(t => typeof(NancyModule).IsAssignableFrom(t) && !t.IsAbstract)
                .ToArray();
        }
    }
}
