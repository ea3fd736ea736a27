using Ninject;
using Ninject.Modules;
using Ninject.Extensions.Conventions;
using AlneBex.Client.Authentication;
using AlneBex.Client.Transport;
using AlneBex.Client.Relay.KillSwitch;
using Nancy.Bootstrapper;
using Nancy.Hosting.Wcf;

namespace AlneBex.Client.Composition
{
    public class MainModule : NinjectModule
    {
        public override void Load()
        {
            Kernel.Bind(x =>
            {
                x.FromThisAssembly()
                 .SelectAllClasses()
                 .BindDefaultInterface();
            });

            Rebind<IAuthenticationCache>().ToMethod(ctx =>
            {
                return new AuthenticationCache(ctx.Kernel.Get<System.Func<IAuthClient>>());
            }).InSingletonScope();

            Rebind<ITransportListener>().ToMethod(ctx =>
            {
                return new TransportListener(ctx.Kernel.Get<System.Func<AlneBex.Client.Threading.ICancellationTokenSource>>(), ctx.Kernel.Get<System.Func<ITransportConnection>>(), ctx.Kernel.Get<Common.Logging.ILoggerFactoryAdapter>());
            }).InSingletonScope();

            Rebind<IHttpKillSwitch>().To<HttpKillSwitch>().InSingletonScope();

            // The relay's Nancy modules are made by the kernel, so the kill module fires the
            // singleton kill switch above.
            Bind<NancyWcfGenericService>().ToMethod(ctx => new NancyWcfGenericService(new DefaultNancyBootstrapper(ctx.Kernel.Get))).InSingletonScope();
        }
    }
}
