/*
 * Serializable pair of an employee id and an integer authentication status, carried inside the OMX
 * return messages.
 */
using System;

namespace AlneBex.ServiceModel.Transport.OMX.Helper_Classes
{
    [Serializable]
    public class EmployeeAuthenticationStatusToExchange
    {
        public int ExchangeEmployeeID
        {
            get { return _exchangeEmployeeID; }
            set { _exchangeEmployeeID = value; }
        }

        public int AuthenticationStatus
        {
            get { return _authenticationStatus; }
            set { _authenticationStatus = value; }
        }

        //constructor for this class
        public EmployeeAuthenticationStatusToExchange(int exchangeEmployeeID, int authenticationStatus)
        {
            // Assigns through the properties rather than the fields; the setters add no logic, so
            // the stored result is the same.
            ExchangeEmployeeID = exchangeEmployeeID;
            AuthenticationStatus = authenticationStatus;
        }

        private int _exchangeEmployeeID;
        private int _authenticationStatus;
    }
}
