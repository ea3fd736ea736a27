/*
 * Ninject module that wires up data access. Load first fixes the process-wide SQL connection
 * string from the company registry. It then binds PelriNorDataContext, a factory for it, and each
 * manager class with fixed constructor arguments, and last binds every class in this assembly to
 * its default interfaces. The connection string step comes first because the context bindings call
 * Utility.GetSQLConnectionString only when they are resolved.
 */
using System;
using System.Linq;
using System.Linq.Expressions;

using AutoMapper;

using Ninject;
using Ninject.Extensions.Conventions;
using Ninject.Modules;
using Ninject.Activation;

using AlneBex.DAL.Repositories;
using AlneBex.DAL.Repositories.DbContext;

using LinqLayer;
using ServiceRegistryHelper;

using AlneBex.DAL.Repositories.EventType;

namespace AlneBex.DAL.Composition
{
	public class MainModule : NinjectModule
	{
		public override void Load()
		{
			// Ordering the registry folder names and taking First picks the alphabetically first
			// company folder; First throws when no folders come back, which stops the module from
			// loading.
			Utility.ForceOverrideSQLConnectionString(RegistryHelper.SqlConnectionStringFromConfig(RegistryHelper.CreateSQLConfigFromRegistry(RegistryHelper.CompanyRegistryFolders().OrderBy(x => x).First(), true)).ToString());

			Kernel.Bind<PelriNorDataContext>()
				.ToMethod(ctx => new PelriNorDataContext(Utility.GetSQLConnectionString(120)));

			// Each call of the bound Func asks the kernel again, so under Ninject's default
			// transient scope every call yields a new context rather than one shared instance.
			Kernel.Bind<Func<PelriNorDataContext>>()
				.ToMethod(ctx => () => ctx.Kernel.Get<PelriNorDataContext>());

			Kernel.Bind <WorkCodeManager>().ToMethod(ctx => new WorkCodeManager(Load_Type.Quick));
			Kernel.Bind <CallsManager>().ToMethod(ctx => new CallsManager(Load_Type.Quick));
			Kernel.Bind <ContactManager>().ToMethod(ctx => new ContactManager());
			Kernel.Bind <ContactTitleManager>().ToMethod(ctx => new ContactTitleManager(Load_Type.Quick));
			Kernel.Bind <ContactTypeManager>().ToMethod(ctx => new ContactTypeManager(Load_Type.Quick));
			Kernel.Bind <EmployeeManager>().ToMethod(ctx => new EmployeeManager(Load_Type.Quick));
			Kernel.Bind <NoteManager>().ToMethod(ctx => new NoteManager(Load_Type.Quick));
			Kernel.Bind <ProjectAssignmentManager>().ToMethod(ctx => new ProjectAssignmentManager(Load_Type.Quick));
			Kernel.Bind <ProjectManager>().ToMethod(ctx => new ProjectManager(Load_Type.Quick));
			Kernel.Bind <ActivityManager>().ToMethod(ctx => new ActivityManager(Load_Type.Quick));
			Kernel.Bind <ScheduleManager>().ToMethod(ctx => new ScheduleManager(0, ScheduleManager.ID_Type.ScheduleID));
			Kernel.Bind<TimeCardManager>().ToMethod(ctx => new TimeCardManager(Load_Type.Quick));
			Kernel.Bind<ToDoManager>().ToMethod(ctx => new ToDoManager());
			Kernel.Bind<PaymentManager>().ToMethod(ctx => new PaymentManager(Load_Type.Quick));
			Kernel.Bind<PaymentInvoiceManager>().ToMethod(ctx => new PaymentInvoiceManager(Load_Type.Quick));
			Kernel.Bind<InvoiceManager>().ToMethod(ctx => new InvoiceManager(-1));
			Kernel.Bind <APXRecurringPaymentScheduleManager>().ToMethod(ctx => new APXRecurringPaymentScheduleManager(Load_Type.Quick));
			Kernel.Bind<ContactUpdateManager>().ToMethod(ctx => new ContactUpdateManager());
			Kernel.Bind<CustomReportsManager>().ToMethod(ctx => new CustomReportsManager());

			// Convention binding maps each class in this assembly to the interfaces whose names
			// match it, so DbContext serves IDbContext and OptimizationProfile serves
			// IOptimizationProfile without explicit bindings.
			Kernel.Bind(x => x
				.FromThisAssembly()
				.SelectAllClasses()
				.BindDefaultInterfaces());
		}
	}
}
