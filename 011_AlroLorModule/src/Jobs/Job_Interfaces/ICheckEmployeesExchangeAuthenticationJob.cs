/*
 * Declares a job that can be started and stopped, plus its authentication-check task method.
 */
namespace AlroLor.Module.Jobs.Job_Interfaces
{
    public interface ICheckEmployeesExchangeAuthenticationJob
    {
        void Start();

        void Stop();

        void CheckEmployeesAuthenticationTask();
    }
}
