namespace cytelor.ManagementContract
{
    /// <summary>
    /// Contains string constants of WCF Service Uris
    /// </summary>
    public static class WCFUris
    {
        private static string ManagementURI = "net.tcp://{0}:9011/ManagementService";
        public static string ManagementServiceURI(string host = null)
        {
            if (string.IsNullOrWhiteSpace(host)) host = "localhost";
            return string.Format(ManagementURI, host);
        }

    }
}
