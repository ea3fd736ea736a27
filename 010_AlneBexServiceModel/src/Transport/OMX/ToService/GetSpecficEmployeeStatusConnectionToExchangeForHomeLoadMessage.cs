/*
 * Request for one employee's status by EmployeeID; the label string repeats the class name
 * exactly, spelling included.
 */
using System;

namespace AlneBex.ServiceModel.Transport.OMX.ToService
{
    [Serializable]
    [MessageLabel("GetSpecficEmployeeStatusConnectionToExchangeForHomeLoadMessage")]
    public class GetSpecficEmployeeStatusConnectionToExchangeForHomeLoadMessage
    {
        public int EmployeeID { get; set; }
    }
}
