/*
 * Unit of work over a LINQ to SQL PelriNorDataContext. Save and Delete only queue entities in
 * memory, and Flush, which Dispose also calls, turns the queues into table inserts and deletes and
 * submits them in one SubmitChanges. Get runs compiled queries with lazy loading off and applies
 * at most one eager-load profile for the context's lifetime.
 */
using System;
using System.Collections.Generic;
using System.Linq.Expressions;
using System.Reflection;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Linq;

using AutoMapper;

using LinqLayer;
using AlneBex.DAL.Optimizations;

namespace AlneBex.DAL.Repositories.DbContext
{
	public class DbContext : IDbContext
	{
		private readonly PelriNorDataContext db;
		private readonly IMapper mapper;

		/// <summary>
		/// Set when the first profile is applied, since LINQ to SQL rejects LoadOptions changes
		/// once a query has returned results; any later profile is ignored.
		/// </summary>
		private bool optimized = false;
		/// <summary>
		/// Set by Save() so that Flush submits even with empty queues, sending changes to entities
		/// the context already tracks.
		/// </summary>
		private bool save = false;
		private readonly List<object> deleted = new List<object>();
		private readonly List<object> saved = new List<object>();
		private readonly object sync = new object();

		public DbContext(IMapper mapper, PelriNorDataContext db)
		{
			this.db = db;
			this.mapper = mapper;
		}

		public void Delete(object item)
		{
			deleted.Add(item);
		}

		public void Flush()
		{
			// If SubmitChanges throws, the queues and flag stay set, so a later Flush retries the
			// same items.
			if (saved.Any() || deleted.Any() || save)
			{
				SaveOrInsertRecords();
				DeleteRecords();
				// ContinueOnConflict tries every change and reports all conflicts together at the
				// end.
				db.SubmitChanges(ConflictMode.ContinueOnConflict);
				save = false;
				saved.Clear();
				deleted.Clear();
			}
		}

		public IQueryable<T> Get<T>(Expression<Func<PelriNorDataContext, IQueryable<T>>> query, IOptimizationProfile optimizations)
		{
			if (db.DeferredLoadingEnabled)
			{
				db.DeferredLoadingEnabled = false;
			}
			if (optimizations != null && !optimized)
			{
				db.LoadOptions = optimizations.Options;
				optimized = true;
			}
			return System.Data.Linq.CompiledQuery.Compile(query)
				(db);
		}

		public T New<T>()
		{
			return Activator.CreateInstance<T>();
		}

		public void Save(object item)
		{
			saved.Add(item);
		}

		public void Save()
		{
			save = true;
		}

		private void DeleteRecords()
		{
			foreach (var itemsOfType in deleted.GroupBy(x => x.GetType()))
			{
				var table = GetTableProperty(itemsOfType.First());
				((ITable)table.GetValue(db)).DeleteAllOnSubmit(itemsOfType);
			}
		}

		private PropertyInfo GetPrimaryKey(object item)
		{
			foreach (var prop in item.GetType().GetProperties())
			{
				if (prop.PropertyType.IsPublic)
				{
					if (prop.GetCustomAttribute<ColumnAttribute>()?.IsPrimaryKey ?? false)
					{
						return prop;
					}
				}
			}

			return null;
		}

		private PropertyInfo GetTableProperty(object item)
		{
			foreach (var prop in db.GetType().GetProperties())
			{
				// Matches only a public Table<X> property whose X is exactly the item's runtime
				// type; otherwise null is returned.
				if (prop.PropertyType.IsPublic && prop.PropertyType.IsGenericType
					&& prop.PropertyType.GetGenericTypeDefinition() == typeof(Table<>)
					&& prop.PropertyType.GenericTypeArguments.Contains(item.GetType()))
				{
					return prop;
				}
			}
			return null;
		}

		private void SaveOrInsertRecords()
		{
			foreach (var itemsOfType in saved.GroupBy(x => x.GetType()))
			{
				var insert = new List<object>();
				var table = GetTableProperty(itemsOfType.First());
				var pk = GetPrimaryKey(itemsOfType.First());

				if (pk.PropertyType != typeof(int))
				{
					throw new NotImplementedException("Primary Keys of this type have yet to be implemented");
				}

				foreach (var item in itemsOfType)
				{
					// Only items whose int key is still 0 count as new; for example, queued rows
					// with keys 0 and 15 put just the first into the insert list.
					if ((int)pk.GetValue(item) == 0)
					{
						insert.Add(item);
					}
				}

				((ITable)table.GetValue(db)).InsertAllOnSubmit(insert);
			}
		}

		public void Dispose()
		{
			Flush();
			db.Dispose();
		}
	}
}
