using System;

//Added for the refresh of the contacts auth status in portal 2
namespace AlneBex.ServiceModel.Transport.OMX.ToClient
{
    [Serializable]
    [MessageLabel("RefreshAuthenticationStatus")]
    public class RefreshAuthenticationStatusMessage
    {
        /// <summary>
        /// The lower-case name is part of the serialized shape.
        /// </summary>
        public int employeeID { get; set; }
        /// <summary>
        /// A plain integer status code with no enum defined here.
        /// </summary>
        public int AuthenticationStatus { get; set; }
    }
}
