using System;
using System.Threading;

namespace AlneBex.Client.Threading
{
    public class CancellationTokenSource : System.Threading.CancellationTokenSource, ICancellationTokenSource
    {
        public CancellationTokenSource() : base()
        {

        }

        public CancellationTokenSource(int millisecondsDelay) : base(millisecondsDelay)
        {

        }

        public CancellationTokenSource(TimeSpan delay) : base(delay)
        {

        }

        bool ICancellationTokenSource.IsCancellationRequested => IsCancellationRequested;

        CancellationToken ICancellationTokenSource.Token => Token;

        void ICancellationTokenSource.Cancel() => Cancel();

        void ICancellationTokenSource.Cancel(bool throwOnFirstException) => Cancel(throwOnFirstException);

        void ICancellationTokenSource.CancelAfter(TimeSpan delay) => CancelAfter(delay);

        void ICancellationTokenSource.CancelAfter(int millisecondsDelay) => CancelAfter(millisecondsDelay);
    }
}
