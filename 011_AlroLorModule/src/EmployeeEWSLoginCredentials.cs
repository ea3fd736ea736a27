using Microsoft.Exchange.WebServices.Data;

namespace AlroLor.Module
{
    /// <summary>
    /// One employee's sign-in to the mail server as AssembleEmployeeLoginCredentials builds it.
    /// </summary>
    public class EmployeeEWSLoginCredentials
    {
        public int ExchangeEmployeeID { get; set; }
        public string ExchangeServerURL { get; set; }
        public string ExchangeUserEmail { get; set; }
        public ExchangeCredentials ExchangeCredentials { get; set; }
    }
}
