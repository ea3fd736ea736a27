using System;
using cytelor.Data;
using cytelor.Http;
using Newtonsoft.Json.Linq;
using PortalService.ServiceModel;

namespace cytelor.Business
{
	public interface IScheduleHandler
	{
		void CreateRequest(ISchedule schedule);
		void DeleteRequest(ISchedule schedule);
		void ConfirmRequest(ISchedule schedule);
	}

	/// <summary>
	/// Schedule requests on the portal, one per local schedule (its id kept in tblSchedule.PortalRequestID).
	/// A deleted request stays on the portal, inactive.
	/// </summary>
	public class ScheduleHandler : IScheduleHandler
	{
		private readonly IHttpClient http;
		private readonly PortalDatabase database;

		public ScheduleHandler(IHttpClient http, PortalDatabase database)
		{
			this.http = http;
			this.database = database;
		}

		public void CreateRequest(ISchedule schedule)
		{
			var body = new
			{
				schedule_id = schedule.ScheduleID,
				contact_id = database.GetPortalID(PortalLink.Contact, schedule.ContactID),
				employee_id = database.GetPortalID(PortalLink.Employee, schedule.EmployeeID),
				begin = schedule.ScheduleBegin,
				end = schedule.ScheduleEnd,
				notes = schedule.Notes,
				active = true,
				confirmed = false
			};
			int portalID = database.GetPortalID(PortalLink.Schedule, schedule.ScheduleID);
			if(portalID > 0) http.Send<object>("PUT", "schedules/" + portalID, body);
			else database.SetPortalID(PortalLink.Schedule, schedule.ScheduleID, (int)http.Send<JObject>("POST", "schedules", body)["id"]);
		}

		public void DeleteRequest(ISchedule schedule)
		{
			int portalID = database.GetPortalID(PortalLink.Schedule, schedule.ScheduleID);
			if(portalID > 0) http.Send<object>("PUT", "schedules/" + portalID, new { active = false });
		}

		/// <summary>
		/// The local schedule wins: times and notes that differ on the portal are set back to the local
		/// ones, a request gone from the portal is made again, and the request is marked confirmed.
		/// </summary>
		public void ConfirmRequest(ISchedule schedule)
		{
			int portalID = database.GetPortalID(PortalLink.Schedule, schedule.ScheduleID);
			JObject remote = null;
			if(portalID > 0)
			{
				try
				{
					remote = http.Send<JObject>("GET", "schedules/" + portalID);
				}
				catch(HttpException e) when(e.StatusCode == System.Net.HttpStatusCode.NotFound) { }
			}
			if(remote == null)
			{
				database.SetPortalID(PortalLink.Schedule, schedule.ScheduleID, 0);
				CreateRequest(schedule);
				portalID = database.GetPortalID(PortalLink.Schedule, schedule.ScheduleID);
				remote = new JObject { ["begin"] = schedule.ScheduleBegin, ["end"] = schedule.ScheduleEnd, ["notes"] = schedule.Notes };
			}
			var changes = new JObject { ["confirmed"] = true, ["active"] = true };
			if((DateTime)remote["begin"] != schedule.ScheduleBegin) changes["begin"] = schedule.ScheduleBegin;
			if((DateTime)remote["end"] != schedule.ScheduleEnd) changes["end"] = schedule.ScheduleEnd;
			if((string)remote["notes"] != schedule.Notes) changes["notes"] = schedule.Notes;
			http.Send<object>("PUT", "schedules/" + portalID, changes);
		}
	}
}
