using System;
using System.Data;
using Castle.DynamicProxy;
using Common.Logging;
using cytelor.Business;
using cytelor.Proxy;
using Ninject.Modules;

namespace cytelor.Composition
{
	/// <summary>
	/// The library's bindings but the HTTP client's: the handlers, the authenticator, the proxy engine,
	/// logging, and a new database connection from the factory on every request for one.
	/// </summary>
	public class MainModule : NinjectModule
	{
		private readonly Func<IDbConnection> connectionFactory;

		public MainModule(Func<IDbConnection> connectionFactory)
		{
			this.connectionFactory = connectionFactory;
		}

		public override void Load()
		{
			Bind<IDbConnection>().ToMethod(x => connectionFactory());
			Bind<ILoggerFactoryAdapter>().ToMethod(x => LogManager.Adapter);
			Bind<ProxyGenerator>().ToSelf().InSingletonScope();
			Bind<IProxyEngine>().To<ProxyEngine>().InSingletonScope();
			Bind<IUserAuthenticator>().To<UserAuthenticator>().InSingletonScope();
			Bind<IEmployeeHandler>().To<EmployeeHandler>().InSingletonScope();
			Bind<IFileHandler>().To<FileHandler>().InSingletonScope();
			Bind<IContactHandler>().To<ContactHandler>().InSingletonScope();
			Bind<IProjectHandler>().To<ProjectHandler>().InSingletonScope();
			Bind<IScheduleHandler>().To<ScheduleHandler>().InSingletonScope();
			Bind<IMessageHandler>().To<MessageHandler>().InSingletonScope();
			Bind<IInvoiceHandler>().To<InvoiceHandler>().InSingletonScope();
			Bind<IPaymentHandler>().To<PaymentHandler>().InSingletonScope();
			Bind<IPortalQuestionnaireHandler>().To<PortalQuestionnaireHandler>().InSingletonScope();
			Bind<IESignatureHandler>().To<ESignatureHandler>().InSingletonScope();
			Bind<IAPXHandler>().To<APXHandler>().InSingletonScope();
		}
	}
}
