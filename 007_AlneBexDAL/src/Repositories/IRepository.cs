/*
 * Generic repository contract: TLinqLayer is the type handed to callers, TLinq2SQL the row type a
 * query selects. Get takes a query over PelriNorDataContext plus an optional step applied after
 * compilation and an optional eager-load profile.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Runtime.CompilerServices;

using LinqLayer;

namespace AlneBex.DAL.Repositories
{
	using Optimizations;

	public interface IRepository<TLinqLayer, TLinq2SQL> : IDisposable
	{
		TLinqLayer Create();
		void Delete(TLinqLayer item);
		IList<TLinqLayer> Get(Expression<Func<PelriNorDataContext, System.Linq.IQueryable<TLinq2SQL>>> query, Func<IQueryable<TLinq2SQL>, IQueryable<TLinq2SQL>> applyAfterCompilation = null, IOptimizationProfile optimization = null);
		void Save(TLinqLayer item);
		void Save();
	}
}
