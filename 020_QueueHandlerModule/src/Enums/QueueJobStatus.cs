/*
 * States of a queued job, each with a fixed integer value.
 */
namespace QueueHandler.Module.Enums
{
    public enum QueueJobStatus
    {
        Issued = 0,
        Completed = 1,
        Failed = 2
    }
}
