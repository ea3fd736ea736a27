using System.Reflection;
using AutoMapper;
using cytelor.ObjectMapping;
using Ninject.Modules;

namespace cytelor.Composition
{
	/// <summary>
	/// Binds the mapping service to one engine built from the mapping profiles of the assembly.
	/// </summary>
	public class MappingModule : NinjectModule
	{
		private readonly Assembly assembly;

		public MappingModule(Assembly assembly)
		{
			this.assembly = assembly;
		}

		public override void Load()
		{
			IMapper mapper = new MapperConfiguration(x => x.AddMaps(assembly)).CreateMapper();
			Bind<IMappingService>().ToConstant(new MappingService(mapper));
		}
	}
}
