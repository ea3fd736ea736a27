/*
 * Reply carrying one employee id and authentication status pair, labeled to match
 * ReturnTestEmployeeConnectionToExchangeMessage in OMXTransportMessageLabels.
 */
using AlneBex.ServiceModel.Transport.OMX.Helper_Classes;
using System;

namespace AlneBex.ServiceModel.Transport.OMX.ToClient
{
    [Serializable]
    [MessageLabel("ReturnTestEmployeeConnectionToExchangeMessage")]
    public class ReturnTestEmployeeConnectionToExchangeMessage
    {
        public EmployeeAuthenticationStatusToExchange EmployeeAuthenticationStatusToExchange { get; set; }
    }
}
