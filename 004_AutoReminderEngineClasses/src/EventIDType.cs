namespace AutoReminderEngine.Classes
{
    /// <summary>
    /// Labels the parts of the cycle's event log text: the accounts found, and each account's
    /// processing result.
    /// </summary>
    public enum EventIDType
    {
        Service = 1,
        Process = 2
    }
}
