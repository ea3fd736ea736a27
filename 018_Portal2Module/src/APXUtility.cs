namespace Portal2.Module
{
    /// <summary>
    /// Values of the card-payment provider's recurring schedules, as the recurring payment
    /// download compares them with a schedule status.
    /// </summary>
    public static class APXUtility
    {
        public enum APXScheduleStatus
        {
            Active = 0,
            Completed = 1,
            SuspensionPending = 3,
            Suspended = 4,
            Expired = 5
        }
    }
}
