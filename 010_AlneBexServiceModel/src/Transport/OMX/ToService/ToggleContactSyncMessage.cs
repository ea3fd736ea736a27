/*
 * Request setting contact sync on or off for the employee given by EmployeeID.
 */
using System;

namespace AlneBex.ServiceModel.Transport.OMX.ToService
{
    [Serializable]
    [MessageLabel("ToggleContactSyncMessage")]
    public class ToggleContactSyncMessage
    {
        public bool ContactSyncEnabled { get; set; }
        public int EmployeeID { get; set; }
    }
}
