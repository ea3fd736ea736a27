using CustomReportsAutomation.Module.Jobs;
using CustomReportsAutomation.Module.Services;
using Ninject.Extensions.Conventions;
using Ninject.Modules;
using AlneBex.Client.Transport;

namespace CustomReportsAutomation.Module
{
    public class ReportAutomationModule : NinjectModule
    {
        public override void Load()
        {
            // Binds every class in this assembly to its default interface first; the Rebind calls
            // below then override chosen ones.
            Kernel.Bind(x => { x.FromThisAssembly().SelectAllClasses().BindDefaultInterface(); });

            // Listener, scheduler and email service are singletons, so one instance serves every
            // resolve (the start-up module and the message handler share the scheduler's jobs); the
            // reports service gets a new instance per resolve.
            Rebind<ITransportListener>().To<TransportListener>().InSingletonScope();
            Rebind<IReportAutomationJobScheduler>().To<ReportAutomationJobScheduler>().InSingletonScope();
            Rebind<ICustomReportsService>().To<CustomReportsService>();
            Rebind<IEmailService>().To<EmailService>().InSingletonScope();
        }
    }
}
