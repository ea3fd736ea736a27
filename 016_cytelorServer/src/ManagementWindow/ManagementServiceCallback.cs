/*
 * Receives callbacks from the management service and raises them again as .NET events, so a window
 * can attach handlers to them. Because UseSynchronizationContext is false, Log and StatusChanged
 * run on WCF threads rather than the UI thread. Handlers must therefore marshal any UI work
 * themselves.
 */
using System.ServiceModel;
using cytelor.ManagementContract;

namespace cytelor.Server.ManagementWindow
{
    [CallbackBehavior(UseSynchronizationContext = false)]
    public class ManagementServiceCallback : IManagementCallback
    {
        public delegate void LoggedHandler(string message, string error);
        public event LoggedHandler LoggedEvent;

        public void Log(string message, string error)
        {
            // Raising is skipped when no handler is attached, so callbacks that arrive before
            // wiring are dropped.
            if (LoggedEvent != null)
                LoggedEvent(message, error);
        }

        public delegate void ProgressHandler(double Current, double Total);

        public delegate void CompletedHandler(bool Success);

        public delegate void ConfigStatusHandler(string ConfigName, ConfigStatus status);
        public event ConfigStatusHandler StatusChangedEvent;

        public void StatusChanged(string ConfigName, ConfigStatus status)
        {
            if (StatusChangedEvent != null)
                StatusChangedEvent(ConfigName, status);
        }
    }
}
