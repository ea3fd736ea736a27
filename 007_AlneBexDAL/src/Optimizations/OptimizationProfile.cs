/*
 * Collects eager-load rules: each expression given to Optimize is added to one DataLoadOptions
 * instance, which callers then hand to a data context.
 */
using System;
using System.Linq.Expressions;

using System.Data.Linq;

namespace AlneBex.DAL.Optimizations
{
	public class OptimizationProfile : IOptimizationProfile
	{
		public DataLoadOptions Options { get; } = new DataLoadOptions();

		public void Optimize<T>(params Expression<Func<T, object>>[] expressions)
		{
			foreach (var expression in expressions)
			{
				Options.LoadWith(expression);
			}
		}
	}
}
