/*
 * Reply holding a list of employee id and status pairs; the list is null until assigned, and each
 * item is built with the two-argument constructor.
 */
using AlneBex.ServiceModel.Transport.OMX.Helper_Classes;
using System;
using System.Collections.Generic;

namespace AlneBex.ServiceModel.Transport.OMX.ToClient
{
    [Serializable]
    [MessageLabel("ReturnEmployeesStatusConnectionToExchangeMessage")]
    public class ReturnEmployeesStatusConnectionToExchangeMessage
    {
        public List<EmployeeAuthenticationStatusToExchange> EmployeesAuthenticationStatusToExchange { get; set; }
    }
}
