using AutoMapper;

namespace cytelor.ObjectMapping
{
	public interface IMappingService
	{
		/// <summary>Maps the object onto a new T with the maps of the mapping profiles.</summary>
		T Map<T>(object source);

		/// <summary>The mapping engine that holds the map from TSource to TDestination.</summary>
		IMapper GetEngine<TSource, TDestination>();
	}
}
