// Stand-in for System.ServiceProcess.ServiceController (Mono's throws NotImplementedException): the
// service control manager of this machine is a folder, $SERVICECONTROL_DATA (default $TMPDIR/ServiceControl).
// A service's start registers it there as <folder>/<name>/command (the shell command line that starts it)
// and <folder>/<name>/pid (the process that runs it). Status is Running while that process lives, else
// Stopped; Start runs the command detached; a name nobody registered throws InvalidOperationException.
using System.Diagnostics;
using System.IO;
using System.Threading;

namespace System.ServiceProcess
{
    public enum ServiceControllerStatus
    {
        Stopped = 1,
        Running = 4
    }

    public class ServiceController : IDisposable
    {
        private readonly string folder;

        public ServiceController(string name)
        {
            ServiceName = name;
            folder = Path.Combine(Environment.GetEnvironmentVariable("SERVICECONTROL_DATA") ?? Path.Combine(Path.GetTempPath(), "ServiceControl"), name);
        }

        public string ServiceName { get; }

        public ServiceControllerStatus Status
        {
            get
            {
                var pid = File.ReadAllText(Registered("pid")).Trim();
                try
                {
                    Process.GetProcessById(int.Parse(pid)).Dispose();
                    return ServiceControllerStatus.Running;
                }
                catch (ArgumentException)
                {
                    return ServiceControllerStatus.Stopped;
                }
            }
        }

        public void Start()
        {
            Process.Start(new ProcessStartInfo("/bin/sh", "\"" + Registered("command") + "\"") { UseShellExecute = false, WorkingDirectory = "/" }).Dispose();
        }

        public void WaitForStatus(ServiceControllerStatus desiredStatus)
        {
            while (Status != desiredStatus) Thread.Sleep(250);
        }

        public void Dispose()
        {
        }

        private string Registered(string file)
        {
            var path = Path.Combine(folder, file);
            if (!File.Exists(path)) throw new InvalidOperationException($"Service {ServiceName} was not found on computer '.'.");
            return path;
        }
    }
}
