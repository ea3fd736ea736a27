/*
 * Request setting task sync on or off for the employee given by EmployeeID.
 */
using System;

namespace AlneBex.ServiceModel.Transport.OMX.ToService
{
    [Serializable]
    [MessageLabel("ToggleTaskSyncMessage")]
    public class ToggleTaskSyncMessage
    {
        public bool TaskSyncEnabled { get; set; }
        public int EmployeeID { get; set; }
    }
}
