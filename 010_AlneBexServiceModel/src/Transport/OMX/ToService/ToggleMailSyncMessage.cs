/*
 * Request setting mail sync on or off for the employee given by EmployeeID.
 */
using System;

namespace AlneBex.ServiceModel.Transport.OMX.ToService
{
    [Serializable]
    [MessageLabel("ToggleMailSyncMessage")]
    public class ToggleMailSyncMessage
    {
        public bool MailSyncEnabled { get; set; }
        public int EmployeeID { get; set; }
    }
}
