using System;
using System.IO;
using System.Linq;
using System.Reflection;
using AutoMapper;
using Common.Logging;
using Ninject;
using Ninject.Modules;

namespace AlneBex.Bootstrapper
{
    /// <summary>
    /// Builds the service's kernel from the client, data and document modules, the portal services and
    /// the Ninject modules of the plug-in module assemblies (*.Module.dll) beside the service. Loading
    /// those assemblies here is what lets the service find their initializers and handlers.
    /// </summary>
    public static class AlneBexBootstrapper
    {
        public static IKernel Initialize()
        {
            IKernel kernel = new StandardKernel(new AlneBex.Client.Composition.MainModule(), new AlneBex.DAL.Composition.MainModule(),
                new AlneBex.DMS.Composition.MainModule(), new Portal2.Bootstrapper.Portal2ServicesModule());

            var assemblies = Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.Module.dll").Select(file => Assembly.Load(AssemblyName.GetAssemblyName(file))).ToList();
            foreach (var assembly in assemblies)
            {
                kernel.Load(assembly.GetExportedTypes().Where(type => typeof(NinjectModule).IsAssignableFrom(type) && !type.IsAbstract)
                    .Select(type => (NinjectModule)Activator.CreateInstance(type)).ToArray());
            }

            // Logging as configured (App.config); one mapper holding every profile of the portal and the modules.
            kernel.Bind<ILoggerFactoryAdapter>().ToMethod(context => LogManager.Adapter);
            assemblies.Add(typeof(Portal2.Mappings.CoreMappings).Assembly);
            kernel.Bind<IMapper>().ToConstant(new MapperConfiguration(config => config.AddMaps(assemblies)).CreateMapper());
            return kernel;
        }
    }
}
