/*
 * Access to queued jobs: list the jobs of one type, add a job with a bool result, and remove a job
 * by its double ID.
 */
using System.Collections.Generic;
using QueueHandler.Module.Classes;
using QueueHandler.Module.Enums;

namespace QueueHandler.Module.Modules.Queue_Jobs_Module
{
    public interface IQueueJobsModule
    {
        List<QueueJob> GetQueueJobs(QueueJobType queueJobType);
        bool AddQueueJob(QueueJob queueJob);
        void RemoveJobFromQueue(double ID);
    }
}
