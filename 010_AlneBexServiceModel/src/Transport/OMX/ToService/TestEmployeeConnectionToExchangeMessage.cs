/*
 * Request carrying ExchangeEmployeeID, the same name used in
 * EmployeeAuthenticationStatusToExchange.
 */
using System;

namespace AlneBex.ServiceModel.Transport.OMX.ToService
{
    [Serializable]
    [MessageLabel("TestEmployeeConnectionToExchangeMessage")]
    public class TestEmployeeConnectionToExchangeMessage
    {
        public int ExchangeEmployeeID { get; set; }
    }
}
