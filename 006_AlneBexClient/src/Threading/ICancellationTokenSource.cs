using System;
using System.Threading;

namespace AlneBex.Client.Threading
{
    /// <summary>
    /// A cancellation source made through a factory, so each start of a listener or queue gets its
    /// own.
    /// </summary>
    public interface ICancellationTokenSource
    {
        bool IsCancellationRequested { get; }

        CancellationToken Token { get; }

        void Cancel();

        void Cancel(bool throwOnFirstException);

        void CancelAfter(TimeSpan delay);

        void CancelAfter(int millisecondsDelay);
    }
}
