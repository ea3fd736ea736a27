using System;
using AutoMapper;

namespace cytelor.ObjectMapping
{
	/// <summary>
	/// The mapping service over one AutoMapper engine built from the profiles of an assembly.
	/// </summary>
	public class MappingService : IMappingService
	{
		private readonly IMapper mapper;

		public MappingService(IMapper mapper)
		{
			this.mapper = mapper;
		}

		public T Map<T>(object source)
		{
			return mapper.Map<T>(source);
		}

		public IMapper GetEngine<TSource, TDestination>()
		{
			if(mapper.ConfigurationProvider.FindTypeMapFor<TSource, TDestination>() == null)
				throw new InvalidOperationException("No map from " + typeof(TSource).Name + " to " + typeof(TDestination).Name + ".");
			return mapper;
		}
	}
}
