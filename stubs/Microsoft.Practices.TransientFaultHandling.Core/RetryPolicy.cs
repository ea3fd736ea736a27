// Stand-in for the transient fault handling application block (not served here): runs an action
// again, after the strategy's delay, while it fails with an error the detection strategy calls
// transient and retries are left.
using System;
using System.Threading;

namespace Microsoft.Practices.TransientFaultHandling
{
    public interface ITransientErrorDetectionStrategy
    {
        bool IsTransient(Exception ex);
    }

    public class RetryPolicy<T> where T : ITransientErrorDetectionStrategy, new()
    {
        private readonly T detectionStrategy = new T();
        private readonly RetryStrategy retryStrategy;

        public RetryPolicy(RetryStrategy retryStrategy)
        {
            this.retryStrategy = retryStrategy;
        }

        public void ExecuteAction(Action action)
        {
            for (var retryCount = 0; ; retryCount++)
            {
                try
                {
                    action();
                    return;
                }
                catch (Exception ex) when (retryCount < retryStrategy.RetryCount && detectionStrategy.IsTransient(ex))
                {
                    Thread.Sleep(retryStrategy.GetDelay(retryCount + 1));
                }
            }
        }
    }

    public abstract class RetryStrategy
    {
        /// <summary>10 retries, waiting 1 s growing exponentially (by about 10 s steps) up to 30 s.</summary>
        public static RetryStrategy DefaultExponential { get; } = new ExponentialBackoff(10, TimeSpan.FromSeconds(1), TimeSpan.FromSeconds(30), TimeSpan.FromSeconds(10));

        protected RetryStrategy(int retryCount)
        {
            RetryCount = retryCount;
        }

        public int RetryCount { get; }

        public abstract TimeSpan GetDelay(int retry);
    }

    public class ExponentialBackoff : RetryStrategy
    {
        private readonly TimeSpan minBackoff;
        private readonly TimeSpan maxBackoff;
        private readonly TimeSpan deltaBackoff;

        public ExponentialBackoff(int retryCount, TimeSpan minBackoff, TimeSpan maxBackoff, TimeSpan deltaBackoff) : base(retryCount)
        {
            this.minBackoff = minBackoff;
            this.maxBackoff = maxBackoff;
            this.deltaBackoff = deltaBackoff;
        }

        public override TimeSpan GetDelay(int retry)
        {
            var delta = (Math.Pow(2.0, retry - 1) - 1.0) * deltaBackoff.TotalMilliseconds;
            return TimeSpan.FromMilliseconds(Math.Min(minBackoff.TotalMilliseconds + delta, maxBackoff.TotalMilliseconds));
        }
    }
}
