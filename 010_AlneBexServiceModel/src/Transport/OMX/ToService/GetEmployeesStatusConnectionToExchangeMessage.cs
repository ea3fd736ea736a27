/*
 * Request listing several employee ids in one message; EmployeeIDs is null until assigned.
 */
using System;
using System.Collections.Generic;

namespace AlneBex.ServiceModel.Transport.OMX.ToService
{
    [Serializable]
    [MessageLabel("GetEmployeesStatusConnectionToExchangeMessage")]
    public class GetEmployeesStatusConnectionToExchangeMessage
    {
        public List<int> EmployeeIDs { get; set; }
    }
}
