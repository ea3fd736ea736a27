/*
 * Contract for DbContext: Save and Delete queue entities, Save() marks a submit, Flush writes
 * everything and Get runs compiled queries.
 */
using System;
using System.Linq;
using System.Linq.Expressions;

namespace AlneBex.DAL.Repositories.DbContext
{
	using Optimizations;

	using LinqLayer;

	public interface IDbContext : IDisposable
	{
		void Delete(object item);
		void Flush();
		IQueryable<T> Get<T>(Expression<Func<PelriNorDataContext, IQueryable<T>>> query, IOptimizationProfile optimizations = null);
		T New<T>();
		void Save(object item);
		void Save();
	}
}
