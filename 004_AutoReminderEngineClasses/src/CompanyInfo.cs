/*
 * Holds the company name and code that GetInfo fills and the hub send calls receive.
 */
namespace AutoReminderEngine.Classes
{
    public class CompanyInfo
    {
        public string CompanyName { get; set; }
        public string CompanyID { get; set; }
    }
}
