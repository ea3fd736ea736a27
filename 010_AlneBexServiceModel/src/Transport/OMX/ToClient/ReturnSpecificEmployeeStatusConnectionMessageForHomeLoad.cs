/*
 * Reply with a single employee id and status pair; its class name differs in word order from its
 * label ReturnSpecificEmployeeStatusConnectionForHomeLoadMessage.
 */
using AlneBex.ServiceModel.Transport.OMX.Helper_Classes;
using System;

namespace AlneBex.ServiceModel.Transport.OMX.ToClient
{
    [Serializable]
    [MessageLabel("ReturnSpecificEmployeeStatusConnectionForHomeLoadMessage")]
    public class ReturnSpecificEmployeeStatusConnectionMessageForHomeLoad
    {
        public EmployeeAuthenticationStatusToExchange EmployeeAuthenticationStatusToExchange { get; set; }
    }
}
