using AlneBex.Client.Utilities;
using Ninject;
using System.Threading;

namespace CustomReportsAutomation.Module
{
    public abstract class ProcessorBase
    {
        /// <summary>
        /// Shared by every subclass, so pausing one processor pauses them all; reads and writes go
        /// through processingLockObj.
        /// </summary>
        protected static bool isProcessingPaused = false;
        protected static object processingLockObj = new object();

        #region Class Methods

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

        /// <summary>
        /// Pulses only on a real change, so repeating the current state wakes no waiter. PulseAll
        /// wakes every waiter, so each blocked thread re-checks the pause state.
        /// </summary>
        internal static void SetPauseStatus(bool pauseProcessing)
        {
            lock (processingLockObj)
            {
                if (isProcessingPaused != pauseProcessing)
                {
                    isProcessingPaused = pauseProcessing;
                    Monitor.PulseAll(processingLockObj);
                }
            }
        }

        /// <summary>
        /// Blocks the calling thread while processing is paused and returns at once when it is not.
        /// Monitor.Wait releases the lock while waiting, which is what lets SetPauseStatus get in
        /// to resume.
        /// </summary>
        internal static void PauseProcessingWhereRequired()
        {
            lock (processingLockObj)
            {
                // The while check is to protect against spurious wakeups.
                while (isProcessingPaused)
                {
                    // Pause execution of this method until the lockObj is signaled and the isProcessingPaused is evaluated again to see if
                    // this method can continue executing.
                    Monitor.Wait(processingLockObj);

                    // This method has waked and isProcessingPaused evaluates to false. This method has been signalled
                    // to continue executing (i.e. resume processing transport messages).
                    if (!isProcessingPaused)
                    {
                        // An else is not used since while will take care of the wake up when we are still not ready to execute.
                        break;
                    }
                }
            }
        }

        #endregion
    }
}
