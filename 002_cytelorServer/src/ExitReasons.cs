namespace cytelor.Server
{
    /// <summary>
    /// Exit codes of the child process; 0 is a clean stop.
    /// </summary>
    public enum ExitReasons
    {
        StartupFailed = 1,
    }
}
