/*
 * Describes a set of LINQ to SQL eager-load rules that query methods apply through Options.
 */
using System;
using System.Linq.Expressions;

using System.Data.Linq;

using LinqLayer;

namespace AlneBex.DAL.Optimizations
{
	public interface IOptimizationProfile
	{
		DataLoadOptions Options { get; }

		void Optimize<T>(params Expression<Func<T, object>>[] expressions);
	}
}
