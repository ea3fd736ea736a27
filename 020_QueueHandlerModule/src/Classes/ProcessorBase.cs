using System.Threading;

namespace QueueHandler.Module.Classes
{
    /// <summary>
    /// Static state shared by every processor, so one pause flag coordinates all jobs in the
    /// process.
    /// </summary>
    public abstract class ProcessorBase
    {
        protected static bool isProcessingPaused = false;
        protected static object processingLockObj = new object();

        internal static bool IsProcessingPaused
        {
            get
            {
                lock (processingLockObj)
                {
                    return isProcessingPaused;
                }
            }
        }

        internal static void SetPauseStatus(bool pauseProcessing)
        {
            lock (processingLockObj)
            {
                // No pulse is sent when the status does not change.
                if (isProcessingPaused == pauseProcessing) return;
                isProcessingPaused = pauseProcessing;
                //Pulse on processing lock object to wake a waiting thread.
                Monitor.Pulse(processingLockObj);
            }
        }

        internal static void PauseProcessingWhereRequired()
        {
            //Now pause this processing where required:
            lock (processingLockObj)
            {
                // Loops because Monitor.Wait can return after a pulse while the flag is still set.
                while (isProcessingPaused)
                {
                    //Wait to be notified of any change in the paused status:
                    Monitor.Wait(processingLockObj);

                    if (!isProcessingPaused) return;
                }
            }
        }
    }
}
