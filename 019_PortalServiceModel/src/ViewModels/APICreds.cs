namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// The firm's portal API key and account with the signed-in employee, posted to
    /// /authenticate/apicredentials to get a bearer token.
    /// </summary>
    public class APICreds
    {
        public string APIKey { get; set; }
        public long AccountNumber { get; set; }
        public string EmployeeName { get; set; }
        public int EmployeeCompanyID { get; set; }
    }
}
