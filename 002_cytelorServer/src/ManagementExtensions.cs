using System;
using System.Threading.Tasks;

namespace cytelor.Server
{
    public static class ManagementExtensions
    {
        public static Action<cytelor.ManagementContract.IManagementCallback> onError;
        /// <summary>
        /// Runs the callback on a pool thread so a slow or broken client never blocks the caller;
        /// any exception goes to onError if one is set, and is otherwise dropped. One callback at a
        /// time per client: the first calls at once race to open Mono's callback channel.
        /// </summary>
        public static void CallbackSafe(this cytelor.ManagementContract.IManagementCallback callback, Action<cytelor.ManagementContract.IManagementCallback> action)
        {
            Task.Factory.StartNew(() =>
            {
                try
                {
                    lock (callback)
                        action(callback);
                }
                catch (Exception)
                {
                    if (onError != null)
                    {
                        onError(callback);
                    }
                }
            });

        }
    }
}
