using System;
using System.Threading;
using System.Threading.Tasks;

namespace AlneBex.Jobs
{
    public class Job : IJob
    {
        private static readonly TimeSpan ConditionInterval = TimeSpan.FromSeconds(1);

        private readonly CancellationTokenSource cancellation = new CancellationTokenSource();
        private readonly object sync = new object();
        private Func<bool> condition = () => true;
        private Action work = () => { };
        private Action<Task> onCompleted = task => { };
        private Action<Task> onFaulted = task => { };
        private Action<Task> onCanceled = task => { };
        private Action<Task> onAnyResult = task => { };
        private bool queued;

        public string Name { get; private set; }

        public bool Canceled => cancellation.IsCancellationRequested;

        public IJob SetName(string name)
        {
            Name = name;
            return this;
        }

        public IJob ExecuteOnCondition(Func<bool> condition)
        {
            this.condition = condition;
            return this;
        }

        public IJob SetWork(Action work)
        {
            this.work = work;
            return this;
        }

        public IJob OnCompleted(Action<Task> callback)
        {
            onCompleted = callback;
            return this;
        }

        public IJob OnFaulted(Action<Task> callback)
        {
            onFaulted = callback;
            return this;
        }

        public IJob OnCanceled(Action<Task> callback)
        {
            onCanceled = callback;
            return this;
        }

        public IJob OnAnyResult(Action<Task> callback)
        {
            onAnyResult = callback;
            return this;
        }

        /// <summary>Does nothing while the job is already waiting or running, or once canceled.</summary>
        public void Enqueue()
        {
            lock (sync)
            {
                if (queued || Canceled)
                {
                    return;
                }
                queued = true;
            }
            Task.Run(() => WaitAndRun());
        }

        public void Cancel()
        {
            cancellation.Cancel();
        }

        private async Task WaitAndRun()
        {
            Task run = null;
            try
            {
                while (!condition())
                {
                    await Task.Delay(ConditionInterval, cancellation.Token);
                }
                run = Task.Run(work, cancellation.Token);
                await run;
            }
            catch (Exception e)
            {
                if (run == null)
                {
                    run = e is OperationCanceledException && Canceled ? Task.FromCanceled(cancellation.Token) : Task.FromException(e);
                }
            }

            lock (sync)
            {
                queued = false;
            }
            try
            {
                if (run.IsCanceled)
                {
                    onCanceled(run);
                }
                else if (run.IsFaulted)
                {
                    onFaulted(run);
                }
                else
                {
                    onCompleted(run);
                }
            }
            finally
            {
                onAnyResult(run);
            }
        }
    }
}
