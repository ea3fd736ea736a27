namespace AlneBex.Client.Configuration
{
    /// <summary>
    /// The company the service signs in for: its customer id (product code) and name.
    /// </summary>
    public interface ICompanyConfiguration
    {
        string CId { get; set; }

        string CompanyName { get; set; }
    }

    public class CompanyConfiguration : ICompanyConfiguration
    {
        public string CId { get; set; }

        public string CompanyName { get; set; }
    }
}
