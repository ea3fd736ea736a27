/*
 * Declares a job that can be started and stopped, plus its contact-sync task method.
 */
namespace AlroLor.Module.Jobs.Job_Interfaces
{
    public interface IContactSyncJob
    {
        void Start();

        void Stop();

        void ContactSyncTask();
    }
}
