/*
 * Request naming one employee by EmployeeID, with no other fields.
 */
using System;

namespace AlneBex.ServiceModel.Transport.OMX.ToService
{
    [Serializable]
    [MessageLabel("StopAllJobsForCertainEmployeeMessage")]
    public class StopAllJobsForCertainEmployeeMessage
    {
        public int EmployeeID { get; set; }
    }
}
