using Ninject;
using Ninject.Extensions.Conventions;
using Ninject.Modules;
using Portal2.Services;
using Portal2.Tokens;

namespace Portal2.Bootstrapper
{
    /// <summary>
    /// Binds the portal services to their interfaces by name. The token and REST client services
    /// are singletons, so every service sends through the client Manager initialised and shares its
    /// token. The container also needs ILoggerFactoryAdapter and an IMapper holding CoreMappings.
    /// </summary>
    public class Portal2ServicesModule : NinjectModule
    {
        public override void Load()
        {
            Kernel.Bind(x => x
                .FromThisAssembly()
                .SelectAllClasses()
                .BindDefaultInterface());

            Rebind<ITokenService>().To<TokenService>().InSingletonScope();
            Rebind<IRestClientService>().To<RestClientService>().InSingletonScope();
        }
    }
}
