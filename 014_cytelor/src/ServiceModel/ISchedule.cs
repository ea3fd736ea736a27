using System;

namespace PortalService.ServiceModel
{
	/// <summary>
	/// An appointment a client asked for on the portal, or that is offered to the client there.
	/// </summary>
	public interface ISchedule
	{
		int ScheduleID { get; }
		int ContactID { get; }
		int EmployeeID { get; }
		DateTime ScheduleBegin { get; }
		DateTime ScheduleEnd { get; }
		string Notes { get; }
	}
}
