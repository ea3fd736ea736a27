namespace cytelor.ManagementContract
{
    public class SQLConfig
    {
        public string Display { get; set; }
        public string Server { get; set; }
        public string Instance { get; set; }
        public string Database { get; set; }
        public string User { get; set; }
        public string Password { get; set; }
        public string Endpoint { get; set; }
        public ConfigStatus Status { get; set; }
    }
}
