using System;
using Microsoft.Exchange.WebServices.Data;

namespace AlroLor.Module.Models
{
    /// <summary>
    /// What the service holds in memory for one employee's mailbox: the last connection status, the
    /// service built after a successful test, its version and URL, and the last connection error.
    /// </summary>
    public class EmployeeExchangeInformation
    {
        public OMXUtility.OMXAuthenticationStatus EmployeeExchangeAuthenticationStatus { get; set; } = OMXUtility.OMXAuthenticationStatus.NoStatus;
        public ExchangeService EmployeeExchangeService { get; set; }
        public ExchangeVersion EmployeeExchangeVersion { get; set; } = ExchangeVersion.Exchange2007_SP1;
        public string EmployeeExchangeServerURL { get; set; }
        public Exception EmployeeExcahngeException { get; set; }
    }
}
