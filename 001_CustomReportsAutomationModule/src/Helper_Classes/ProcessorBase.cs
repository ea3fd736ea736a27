/*
 * Keeps one process-wide pause flag shared by all processors and guarded by a single lock;
 * SetPauseStatus changes it, and PauseProcessingWhereRequired blocks callers while it is set.
 */
using System.Threading;

namespace CustomReportsAutomation.Module.Helper_Classes {
    public abstract class ProcessorBase {
        protected static bool isProcessingPaused = false;
        protected static object processingLockObj = new object();

        internal static bool IsProcessingPaused {
            get {
                lock (processingLockObj) {
                    return isProcessingPaused;
                }
            }
        }

        public ProcessorBase() {
        }

        internal static void SetPauseStatus(bool pauseProcessing) {
            lock (processingLockObj) {
                // Skipping an unchanged value avoids needless wake-ups.
                if (isProcessingPaused == pauseProcessing) {
                    return;
                }

                isProcessingPaused = pauseProcessing;
                // Wakes every thread blocked in PauseProcessingWhereRequired so each rechecks the
                // flag.
                Monitor.PulseAll(processingLockObj);
            }
        }

        internal static void PauseProcessingWhereRequired()
        {
            lock (processingLockObj)
            {
                while (isProcessingPaused)
                {
                    // Wait releases the lock while blocked, letting SetPauseStatus acquire it, and
                    // reacquires it before returning.
                    Monitor.Wait(processingLockObj);
                    if (!isProcessingPaused)
                    {
                        return;
                    }
                }
            }
        }
    }
}
