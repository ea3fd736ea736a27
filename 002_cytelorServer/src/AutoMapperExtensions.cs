/*
 * Adds a LINQ helper that projects a source query to a destination type, using the AutoMapper
 * configuration the mapping service holds for that pair.
 */
using System.Linq;
using AutoMapper;
using AutoMapper.QueryableExtensions;
using cytelor.ObjectMapping;

namespace cytelor.Server
{
    public static class AutoMapperExtensions
    {
        public static IQueryable<TDestination> Project<TSource, TDestination>(
            this IQueryable<TSource> source,
            IMappingService mapper)
        {
            return source.ProjectTo<TDestination>(mapper.GetEngine<TSource, TDestination>().ConfigurationProvider);
        }
    }
}
