/*
 * Request setting calendar sync on or off for the employee given by EmployeeID.
 */
using System;

namespace AlneBex.ServiceModel.Transport.OMX.ToService
{
    [Serializable]
    [MessageLabel("ToggleCalendarSyncMessage")]
    public class ToggleCalendarSyncMessage
    {
        public bool CalendarSyncEnabled { get; set; }
        public int EmployeeID { get; set; }
    }
}
