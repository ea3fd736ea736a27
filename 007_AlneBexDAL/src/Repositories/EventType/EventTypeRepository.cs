/*
 * Repository for LinqLayer.EventType that hands its work to a single EventTypeManager. Create goes
 * to AddNew, and Get goes to LoadQuery over valTblScheduleColor rows, passing along the
 * optimization profile's load options.
 */
using System;
using System.Collections.Generic;
using System.Linq.Expressions;
using System.Data.Linq;

using LinqLayer;
using AlneBex.DAL.Optimizations;

using System.Linq;
using System.Collections.Concurrent;

namespace AlneBex.DAL.Repositories.EventType
{
	public class EventTypeRepository : IEventTypeRepository
	{
		private EventTypeManager eventTypeManager;
		private EventTypeManager EventTypeManager => eventTypeManager;

		/// <summary>
		/// The factory is called once here, and that one manager serves every later call until
		/// Dispose.
		/// </summary>
		public EventTypeRepository(Func<EventTypeManager> eventTypeManagerFactory)
		{
			eventTypeManager = eventTypeManagerFactory();
		}

		public LinqLayer.EventType Create()
		{
			return EventTypeManager.AddNew();
		}

		public void Delete(LinqLayer.EventType item)
		{
			throw new NotImplementedException();
		}

		public IList<LinqLayer.EventType> Get(Expression<Func<PelriNorDataContext, IQueryable<LinqLayer.valTblScheduleColor>>> query, Func<IQueryable<LinqLayer.valTblScheduleColor>, IQueryable<LinqLayer.valTblScheduleColor>> applyAfterCompilation, IOptimizationProfile optimization)
		{
			// With no profile, null options reach LoadQuery rather than an empty DataLoadOptions.
			return EventTypeManager.LoadQuery(query, applyAfterCompilation, optimization?.Options);
		}

		public void Save(LinqLayer.EventType item)
		{
			throw new NotImplementedException();
		}

		public void Save()
		{
			throw new NotImplementedException();
		}

		public void Dispose()
		{
			EventTypeManager.Dispose();
			eventTypeManager = null;
		}
	}
}
