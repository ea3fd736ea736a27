using System;
using System.ServiceModel;
using System.Threading;

namespace Portal2.Module
{
    public abstract class ProcessorBase
    {
        /// <summary>
        /// Static, so one pause flag is shared by every processor in the process; read and write it
        /// only while holding processingLockObj.
        /// </summary>
        protected static bool isProcessingPaused = false;
        protected static readonly object processingLockObj = new object();

        internal static bool IsProcessingPaused
        {
            get { lock (processingLockObj)
                {
                    return isProcessingPaused;
                }; }
        }

        /// <summary>
        /// Sets the pause status for the livepoint items processing and waiting processing.
        /// </summary>
        /// <param name="pauseProcessing">Boolean value which represents whether processing is to be allowed or not.</param>
        internal static void SetPauseStatus(bool pauseProcessing)
        {
            // Pulse wakes only one thread blocked in PauseProcessingWhereRequired, and only when
            // the flag actually changes; setting the same value twice does nothing.
            lock (processingLockObj)
            {
                if (isProcessingPaused != pauseProcessing)
                {
                    isProcessingPaused = pauseProcessing;
                    Monitor.Pulse(processingLockObj);
                }
            }
        }
        /// <summary>
        /// Pauses the processing where required.
        /// </summary>
        internal static void PauseProcessingWhereRequired()
        {
            //Make this thread wait (no processing) only if it is suppose to.
            lock (processingLockObj)
            {
                // The loop re-checks the flag after each wake-up, so a pulse that arrives while
                // the flag is still true puts the thread back to waiting.
                while (isProcessingPaused)
                {
                    Monitor.Wait(processingLockObj);
                    if (!isProcessingPaused)
                    {
                        break;
                    }
                }
            }
        }
    }
}
