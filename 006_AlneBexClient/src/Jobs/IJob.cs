using System;
using System.Threading.Tasks;

namespace AlneBex.Jobs
{
    /// <summary>
    /// A unit of background work. Enqueue waits until its condition holds (checked every second),
    /// runs the work once, then calls OnCompleted, OnFaulted or OnCanceled and after that
    /// OnAnyResult; a job that should run again enqueues itself from there. Cancel stops a
    /// waiting job at once (OnCanceled) and keeps a running one from being enqueued again.
    /// </summary>
    public interface IJob
    {
        bool Canceled { get; }

        IJob SetName(string name);

        IJob ExecuteOnCondition(Func<bool> condition);

        IJob SetWork(Action work);

        IJob OnCompleted(Action<Task> callback);

        IJob OnFaulted(Action<Task> callback);

        IJob OnCanceled(Action<Task> callback);

        IJob OnAnyResult(Action<Task> callback);

        void Enqueue();

        void Cancel();
    }
}
