using AutoMapper;
using Common.Logging;
using Ninject;
using Portal2.Mappings;

namespace Portal2.Bootstrapper
{
    /// <summary>
    /// Builds the container Manager.Instance takes its services from: the portal services, Common.
    /// Logging's configured adapter and a mapper holding CoreMappings.
    /// </summary>
    public static class Portal2Bootstrapper
    {
        public static IKernel Initialize()
        {
            IKernel kernel = new StandardKernel(new Portal2ServicesModule());
            kernel.Bind<ILoggerFactoryAdapter>().ToMethod(context => LogManager.Adapter);
            kernel.Bind<IMapper>().ToConstant(new MapperConfiguration(config => config.AddProfile<CoreMappings>()).CreateMapper());
            return kernel;
        }
    }
}
