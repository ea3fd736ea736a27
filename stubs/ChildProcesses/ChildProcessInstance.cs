// Stand-in for the outside ChildProcesses library (see Ipc.cs): the child side.
using System;
using System.Diagnostics;
using System.Linq;
using System.Runtime.InteropServices;
using System.ServiceModel;
using System.Threading;
using System.Threading.Tasks;

namespace ChildProcesses
{
    /// <summary>
    /// Serves the parent-to-child contract, opens a channel to the parent named in the environment
    /// and watches it; Shutdown is set when the parent is gone and ShutdownOnParentExit is on.
    /// </summary>
    public class ChildProcessInstance
    {
        public event EventHandler<ProcessStateChangedEventArgs> ProcessStateChanged;

        public bool ShutdownOnParentExit { get; set; }
        public bool Shutdown { get; private set; }
        public bool IpcChannelAvailable { get; private set; }
        /// <summary>
        /// The parent is told the channel is up when the program first takes it, so the parent's
        /// first call finds the program able to report back over it.
        /// </summary>
        public object ChildParentIpc
        {
            get
            {
                if (!registered)
                {
                    registered = true;
                    Task.Run(() => ((IChildParentIpc)channel).RegisterChild(CurrentProcess.Id, address));
                }
                return channel;
            }
        }
        public Process CurrentProcess { get; } = Process.GetCurrentProcess();

        private ServiceHost host;
        private object channel;
        private string address;
        private bool registered;

        public ChildProcessInstance()
        {
            // A child started without a window does not take the Ctrl+C of the parent's terminal;
            // the parent stops it.
            if (Environment.OSVersion.Platform == PlatformID.Unix)
                signal(SIGINT, SIG_IGN);
            new Thread(Connect) { IsBackground = true }.Start();
        }

        private const int SIGINT = 2;
        private static readonly IntPtr SIG_IGN = new IntPtr(1);

        [DllImport("libc")]
        private static extern IntPtr signal(int signum, IntPtr handler);

        protected virtual Type GetIChildParentIpcType()
        {
            return typeof(IChildParentIpc);
        }

        protected virtual Type GetParentChildIpcType()
        {
            return typeof(ParentChildIpc);
        }

        private void Connect()
        {
            Process parent = null;
            try
            {
                parent = Process.GetProcessById(int.Parse(Environment.GetEnvironmentVariable(Ipc.ParentIdVariable)));
                var serviceType = GetParentChildIpcType();
                // The most derived contract the service implements.
                var contract = serviceType.GetInterfaces().Where(i => typeof(IParentChildIpc).IsAssignableFrom(i)).OrderByDescending(i => i.GetInterfaces().Length).First();
                host = Ipc.OpenHost("ParentChildIpc", uri =>
                {
                    var service = new ServiceHost(serviceType, uri);
                    service.AddServiceEndpoint(contract, Ipc.Binding(), "");
                    return service;
                });
                address = host.BaseAddresses[0].ToString();

                channel = Ipc.OpenChannel(GetIChildParentIpcType(), Environment.GetEnvironmentVariable(Ipc.ParentAddressVariable));
                IpcChannelAvailable = true;
                Raise(ProcessStateChangedEnum.IpcChannelAvailable);
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.ToString());
            }

            while (parent != null && !parent.HasExited || !ShutdownOnParentExit)
            {
                Thread.Sleep(1000);
            }
            Shutdown = true;
            Raise(ProcessStateChangedEnum.ShutdownRequested);
        }

        private void Raise(ProcessStateChangedEnum action)
        {
            ProcessStateChanged?.Invoke(this, new ProcessStateChangedEventArgs { Action = action });
        }
    }
}
